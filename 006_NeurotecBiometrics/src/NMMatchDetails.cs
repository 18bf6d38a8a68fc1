/*
 * Wraps a natively allocated match-details record that holds a score and optional finger and face
 * sub-results, and moves it to and from byte buffers and streams. Each Deserialize overload ends
 * in a native call that returns a pointer. The constructor adopts that pointer as owned data and
 * copies it into the sequential MatchDetailsData struct. It then builds a child wrapper for each
 * sub-result pointer that is not zero. The children don't own their memory: the parent frees the
 * whole record through NMMatchDetailsFree, and Dispose detaches the children and disposes them
 * before the base release.
 */
using System.Runtime.InteropServices;
using System;

namespace Neurotec.Biometrics
{
	#region public class NMMatchDetails

	public class NMMatchDetails : NInfoObject
	{
		#region specific fields
		private NMMatchDetails.NMFingersMatchDetails fingersMatchDetails;

		private NMMatchDetails.NMFacesMatchDetails facesMatchDetails;
		#endregion

		#region import/export API

		#region static functions

		[DllImport("NMatcher.dll", EntryPoint = "NMMatchDetailsDeserialize")]
		private static extern int NMMatchDetailsDeserialize(IntPtr buffer, UIntPtr bufferLength, out IntPtr pMatchDetails);

		public static NMMatchDetails Deserialize(IntPtr buffer, int bufferLength)
		{
			// A negative length is rejected here because the uint cast below would wrap it, for
			// example -1 into 4294967295.
			if (bufferLength < 0) throw new ArgumentOutOfRangeException("bufferLength", "bufferLength is less than zero");
			IntPtr matchDetails;
			// NResult.Check throws on a failing status, so a wrapper is created only when the
			// native side produced a record; true makes the new object responsible for freeing it.
			NResult.Check(NMMatchDetailsDeserialize(buffer, new UIntPtr((uint)bufferLength), out matchDetails));
			return new NMMatchDetails(matchDetails, true);
		}

		public static NMMatchDetails Deserialize(byte[] buffer)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");
			// The array is pinned so its address stays fixed while native code reads it; the
			// finally block unpins it whether deserialization succeeds or throws.
			GCHandle handle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return Deserialize(handle.AddrOfPinnedObject(), buffer.Length);
			}
			finally
			{
				handle.Free();
			}
		}

		[DllImport("NMatcher.dll", EntryPoint = "NMMatchDetailsDeserializeFromStream")]
		private static extern int NMMatchDetailsDeserializeFromStream(IntPtr hStream, out IntPtr pMatchDetails);

		/// <summary>
		/// The return type here is NMMatchDetails, as the other Deserialize overloads return.
		/// NStream.FromStream is called with false, and the wrapper is disposed
		/// once the call finishes.
		/// </summary>
		public static NMMatchDetails Deserialize(System.IO.Stream stream)
		{
			using (NStream nStream = NStream.FromStream(stream, false))
			{
				IntPtr pMatchDetails;
				NResult.Check(NMMatchDetailsDeserializeFromStream(nStream.Handle, out pMatchDetails));
				return new NMMatchDetails(pMatchDetails, true);
			}
		}

		[DllImport("NMatcher.dll", EntryPoint = "NMMatchDetailsFree")]
		private static extern void NMMatchDetailsFree(IntPtr pMatchDetails);

		#endregion

		#endregion

		#region internal constructors
		/// <summary>
		/// Managed copy of the native record, refreshed by Update and set to null by ResetData.
		/// </summary>
		private MatchDetailsData data = new MatchDetailsData();

		protected internal NMMatchDetails(IntPtr pData, bool ownsData)
			: base(pData, ownsData)
		{
			Update();
			// The children are built only after Update because their pointers are read from the
			// freshly filled data; a zero pointer leaves the field null.
			fingersMatchDetails = data.FingersMatchDetails == IntPtr.Zero ? null : new NMFingersMatchDetails(data.FingersMatchDetails, this);
			facesMatchDetails = data.FacesMatchDetails == IntPtr.Zero ? null : new NMFacesMatchDetails(data.FacesMatchDetails, this);
		}
		#endregion

		#region internal properties (NInfoObject overrides)

		internal new IntPtr PData
		{
			get { return base.PData; }
		}
		#endregion

		#region internal NInfoObject overrides

		/// <summary>
		/// Frees the whole native record, including the memory the children point into, since they
		/// were created with ownsData false.
		/// </summary>
		protected override void FreeData(IntPtr pData)
		{
			NMMatchDetailsFree(pData);
		}

		protected override void ResetData()
		{
			data = null;
		}
		#endregion

		#region internal NObject overrides
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// owner is cleared before each child is disposed, so the child's IsOwned already
				// reports false during its own Dispose.
				if (fingersMatchDetails != null)
				{
					fingersMatchDetails.owner = null;
					fingersMatchDetails.Dispose();
				}
				if (facesMatchDetails != null)
				{
					facesMatchDetails.owner = null;
					facesMatchDetails.Dispose();
				}
			}
			fingersMatchDetails = null;
			facesMatchDetails = null;
			base.Dispose(disposing);
		}
		#endregion

		#region data packing

		protected internal void Update()
		{
			// The base UpdateData fills data from native memory, and then the children refresh;
			// during construction they are still null, so only the struct is filled.
			UpdateData(data);
			if (fingersMatchDetails != null)
				fingersMatchDetails.UpdateInternal();
			if (facesMatchDetails != null)
				facesMatchDetails.UpdateInternal();
		}
		#endregion

		#region internal types

		/// <summary>
		/// Sequential layout keeps the declaration order (score, then the finger pointer, then the
		/// face pointer) so the struct can be filled from the native record.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		protected sealed class MatchDetailsData
		{
			#region members
			internal int Score;

			internal IntPtr FingersMatchDetails = IntPtr.Zero;
			internal IntPtr FacesMatchDetails = IntPtr.Zero;
			#endregion

			#region interface

			#region constructors

			public MatchDetailsData()
			{
			}

			#endregion

			#endregion
		}
		#endregion

		#region public properties

		protected MatchDetailsData Data
		{
			get
			{
				// Check runs before the cached struct is returned, so every read of Score goes
				// through it.
				Check();
				return data;
			}
		}
		#endregion

		#region public functions

		[DllImport("NMatcher.dll", EntryPoint = "NMMatchDetailsSerialize")]
		private static extern int NMMatchDetailsSerialize(IntPtr pMatchDetails, out IntPtr buffer, out UIntPtr bufferLength);

		public NBuffer Serialize()
		{
			IntPtr buffer;
			UIntPtr length;
			NResult.Check(NMMatchDetailsSerialize(PData, out buffer, out length));
			// KeepAlive holds this wrapper until the native call returns, so a finalizer can't
			// free PData while it is being serialized.
			GC.KeepAlive(this);
			return NBuffer.Wrap(buffer, length);
		}

		[DllImport("NMatcher.dll", EntryPoint = "NMMatchDetailsSerializeToStream")]
		private static extern int NMMatchDetailsSerializeToStream(IntPtr pMatchDetails, IntPtr hStream);

		public void Serialize(System.IO.Stream stream)
		{
			using (NStream nStream = NStream.FromStream(stream, false))
			{
				NResult.Check(NMMatchDetailsSerializeToStream(PData, nStream.Handle));
				GC.KeepAlive(this);
			}
		}
		#endregion

		#region public properties

		public int Score
		{
			get { return Data.Score; }
		}

		public NfsmMatchDetails FingersMatchDetails
		{
			get
			{
				Check();
				return fingersMatchDetails;
			}
		}

		public NlsmMatchDetails FacesMatchDetails
		{
			get
			{
				Check();
				return facesMatchDetails;
			}
		}

		private sealed class NMFingersMatchDetails : NfsmMatchDetails
		{
			internal NMMatchDetails owner;

			public NMFingersMatchDetails(IntPtr pData, NMMatchDetails owner)
				: base(pData, false)
			{
				this.owner = owner;
			}

			internal void UpdateInternal()
			{
				Update();
			}

			/// <summary>
			/// Reports ownership while the parent link is set; the parent breaks that link in its
			/// Dispose.
			/// </summary>
			protected override bool IsOwned
			{
				get { return owner != null; }
			}
		}

		private sealed class NMFacesMatchDetails : NlsmMatchDetails
		{
			internal NMMatchDetails owner;

			public NMFacesMatchDetails(IntPtr pData, NMMatchDetails owner)
				: base(pData, false)
			{
				this.owner = owner;
			}

			internal void UpdateInternal()
			{
				Update();
			}

			protected override bool IsOwned
			{
				get { return owner != null; }
			}
		}
		#endregion
	}
	
	#endregion
}
