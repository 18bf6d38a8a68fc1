/*
 * Exposes one record of the native per-finger array that belongs to an NfsmMatchDetails as a
 * managed object. The internal constructor reads the record at the given address, advances the
 * caller's pointer by Marshal.SizeOf of FingerMatchDetailsData so successive constructions walk
 * the array, and wraps the record's nested details pointer only when it is non-zero. Update
 * re-reads the same address and refreshes that nested wrapper. Dispose clears the nested owner
 * before disposing it, and every getter first runs the owner's CheckInternal.
 */
using System;
using System.Runtime.InteropServices;

namespace Neurotec.Biometrics
{
	public sealed class NfsmFingerMatchDetails : MarshalByRefObject
	{
		#region Private fields

		private NfsmMatchDetails owner;
		private IntPtr pData;
		private FingerMatchDetailsData data = new FingerMatchDetailsData();

		private FingerNfmMatchDetails nfmMatchDetails;
		#endregion

		#region Private types

		/// <summary>
		/// Field order must match the native record, because its marshaled size is the stride
		/// between records.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		private sealed class FingerMatchDetailsData
		{
			#region Public fields

			internal int Score;
			internal int MatchedIndex;
			internal IntPtr NfmMatchDetails = IntPtr.Zero;
			#endregion
		}

		private sealed class FingerNfmMatchDetails : NfmMatchDetails
		{
			#region Public fields

			internal NfsmMatchDetails owner = null;		
			#endregion

			public FingerNfmMatchDetails(IntPtr pData, NfsmMatchDetails owner)
				: base(pData, false)
			{ 
				this.owner = owner;
			}

			#region Internal methods

			internal void UpdateInternal()
			{
				Update();
			}

			#endregion

			#region Overridden protected properties

			protected override bool IsOwned
			{
				get { return owner != null; }
			}
			#endregion
		}
		#endregion

		#region Private methods

		internal NfsmFingerMatchDetails(ref IntPtr pData, NfsmMatchDetails owner)
		{
			this.owner = owner;
			this.pData = pData;

			Update();
			pData = (IntPtr)(pData.ToInt64() + Marshal.SizeOf(typeof(FingerMatchDetailsData)));
			this.nfmMatchDetails = data.NfmMatchDetails == IntPtr.Zero ? null : new FingerNfmMatchDetails(data.NfmMatchDetails, owner);		
		}

		internal void Dispose()
		{
			if (nfmMatchDetails != null)
			{
				nfmMatchDetails.owner = null;
				nfmMatchDetails.Dispose();
				nfmMatchDetails = null;
			}

			data = null;
		}

		internal void Update()
		{
			Marshal.PtrToStructure(pData, data);

			if (nfmMatchDetails != null)
			{
				nfmMatchDetails.UpdateInternal();
			}
		}
		#endregion

		#region Public properties

		public int Score
		{
			get
			{
				owner.CheckInternal();
				return data.Score;
			}
		}

		public int MatchedIndex
		{
			get
			{
				owner.CheckInternal();
				return data.MatchedIndex;
			}
		}

		public NfmMatchDetails NfmMatchDetails
		{
			get
			{
				owner.CheckInternal();
				return nfmMatchDetails;
			}
		}
		#endregion
	}
}
