/*
 * Wraps a native match-details record held by NMatcher.dll. The static Deserialize overloads build
 * that record from raw memory, a pinned byte array or a stream, and pass its pointer to the
 * constructor as owned data. The constructor then copies the record's fixed fields into a managed
 * MatchDetailsData through Update. Property getters read that copy through Data, which calls Check
 * first, while Serialize passes PData back to the native library to produce a buffer or write to a
 * stream. FreeData and ResetData are the hooks that release the native record and drop the cached
 * copy.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;

namespace Neurotec.Biometrics
{


	public class NfmMatchDetails : NInfoObject
	{
		[DllImport("NMatcher.dll", EntryPoint = "NfmMatchDetailsDeserialize")]
		private static extern int NfmMatchDetailsDeserialize(IntPtr buffer, UIntPtr bufferLength, out IntPtr pMatchDetails);

		public static NfmMatchDetails Deserialize(IntPtr buffer, int bufferLength)
		{
			// Negative lengths are rejected before the cast to uint below, where -1 would
			// otherwise become 4294967295.
			if (bufferLength < 0)
			{
				throw new ArgumentOutOfRangeException("bufferLength", "bufferLength is less than zero");
			}
			IntPtr pMatchDetails;
			NResult.Check(NfmMatchDetailsDeserialize(buffer, new UIntPtr((uint)bufferLength), out pMatchDetails));
			return new NfmMatchDetails(pMatchDetails, true);
		}

		public static NfmMatchDetails Deserialize(byte[] buffer)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");

			// Pinning stops the garbage collector from moving the array while native code reads
			// from its address, and the finally releases the pin even when the native call fails.
			GCHandle pin = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return Deserialize(pin.AddrOfPinnedObject(), buffer.Length);
			}
			finally
			{
				pin.Free();
			}
		}

		[DllImport("NMatcher.dll", EntryPoint = "NfmMatchDetailsDeserializeFromStream")]
		private static extern int NfmMatchDetailsDeserializeFromStream(IntPtr hStream, out IntPtr pMatchDetails);

		public static NfmMatchDetails Deserialize(Stream stream)
		{
			// The NStream wrapper is disposed when the using block ends, after the native record
			// has been read and wrapped.
			using (NStream nStream = NStream.FromStream(stream, false))
			{
				IntPtr pMatchDetails;
				NResult.Check(NfmMatchDetailsDeserializeFromStream(nStream.Handle, out pMatchDetails));
				return new NfmMatchDetails(pMatchDetails, true);
			}
		}

		[DllImport("NMatcher.dll", EntryPoint = "NfmMatchDetailsFree")]
		private static extern void NfmMatchDetailsFree(IntPtr pMatchDetails);

		[DllImport("NMatcher.dll", EntryPoint = "NfmMatchDetailsSerialize")]
		private static extern int NfmMatchDetailsSerialize(IntPtr pMatchDetails, out IntPtr buffer, out UIntPtr bufferLength);

		[DllImport("NMatcher.dll", EntryPoint = "NfmMatchDetailsSerializeToStream")]
		private static extern int NfmMatchDetailsSerializeToStream(IntPtr pMatchDetails, IntPtr hStream);

		private MatchDetailsData data = new MatchDetailsData();

		protected internal NfmMatchDetails(IntPtr pData, bool ownsData)
			: base(pData, ownsData)
		{
			Update();
		}

		internal IntPtr PData { get { return base.PData; } }

		protected override void FreeData(IntPtr pData)
		{
			NfmMatchDetailsFree(pData);
		}

		protected override void ResetData()
		{
			data = null;
		}

		protected internal void Update()
		{
			UpdateData(data);
		}

		[StructLayout(LayoutKind.Sequential)]
		protected sealed class MatchDetailsData
		{
			internal Int32 Score;
			internal Int32 Reserved;
			internal Int32 CenterX;
			internal Int32 CenterY;
			internal byte Rotation;
			internal Int32 TranslationX;
			internal Int32 TranslationY;
			internal Int32 MatedMinutiaCount;
			internal IntPtr MatedMinutiae = IntPtr.Zero;
			public MatchDetailsData()
			{
			}
		}
		protected MatchDetailsData Data { get { Check(); return data; } }

		public NBuffer Serialize()
		{
			IntPtr buffer;
			UIntPtr bufferLength;
			NResult.Check(NfmMatchDetailsSerialize(PData, out buffer, out bufferLength));
			// GC.KeepAlive keeps this object reachable until the native call has returned, so it
			// cannot be finalized while PData is in use.
			GC.KeepAlive(this);
			return NBuffer.Wrap(buffer, bufferLength);
		}

		public void Serialize(Stream stream)
		{
			using (NStream nStream = NStream.FromStream(stream, false))
			{
				NResult.Check(NfmMatchDetailsSerializeToStream(PData, nStream.Handle));
			GC.KeepAlive(this);
			}
		}

		public int Score { get { return Data.Score; } }

		public int Reserved { get { return Data.Reserved; } }

		public int CenterX { get { return Data.CenterX; } }

		public int CenterY { get { return Data.CenterY; } }

		public byte RawRotation { get { return Data.Rotation; } }

		/// <summary>
		/// Converts the raw byte to radians at 256 steps per full turn. A raw 64 gives 64·π/128 =
		/// π/2, and the maximum 255 gives about 6.26, just under 2π.
		/// </summary>
		public double Rotation { get { return (Data.Rotation * Math.PI) / 128; } }

		public int TranslationX { get { return Data.TranslationX; } }

		public int TranslationY { get { return Data.TranslationY; } }

		public NIndexPair[] MatedMinutiae
		{
			get
			{
				// A count of -1 yields null rather than an array; any other count reads that many
				// pairs starting at MatedMinutiae.
				if (Data.MatedMinutiaCount != -1)
				{
					return (NIndexPair[])NCore.PtrToStructureArray(Data.MatedMinutiae, (uint)Data.MatedMinutiaCount, typeof(NIndexPair));
				}
				return null;
			}
		}
	}
}
