/*
 * Wraps a native match-details record from NMatcher.dll that holds a score and an array of
 * sub-entries. Deserialize creates the native record and passes its pointer to the constructor as
 * owned data. The constructor first fills the managed MatchDetailsData through Update, and only
 * then builds the NfsmFingerMatchDetailsCollection, which reads FingerCount and the Fingers
 * pointer from that copy. Update refreshes both the owner's copy and every item, and Dispose tears
 * down the items before the base object. The collection is a fixed, read-only IList whose members
 * call the owner's Check before doing anything else.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.IO;

namespace Neurotec.Biometrics
{
	public class NfsmMatchDetails : NInfoObject
	{
		[DllImport("NMatcher.dll", EntryPoint = "NfsmMatchDetailsDeserialize")]
		private static extern int NfsmMatchDetailsDeserialize(IntPtr buffer, UIntPtr bufferLength, out IntPtr pMatchDetails);

		public static NfsmMatchDetails Deserialize(IntPtr buffer, int bufferLength)
		{
			if (bufferLength < 0)
			{
				throw new ArgumentOutOfRangeException("bufferLength", "bufferLength is less than zero");
			}
			IntPtr pMatchDetails;
			NResult.Check(NfsmMatchDetailsDeserialize(buffer, new UIntPtr((uint)bufferLength), out pMatchDetails));
			return new NfsmMatchDetails(pMatchDetails, true);
		}

		public static NfsmMatchDetails Deserialize(byte[] buffer)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");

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

		[DllImport("NMatcher.dll", EntryPoint = "NfsmMatchDetailsDeserializeFromStream")]
		private static extern int NfsmMatchDetailsDeserializeFromStream(IntPtr hStream, out IntPtr pMatchDetails);

		public static NfsmMatchDetails Deserialize(Stream stream)
		{
			using (NStream nStream = NStream.FromStream(stream, false))
			{
				IntPtr pMatchDetails;
				NResult.Check(NfsmMatchDetailsDeserializeFromStream(nStream.Handle, out pMatchDetails));
				return new NfsmMatchDetails(pMatchDetails, true);
			}
		}

		[DllImport("NMatcher.dll", EntryPoint = "NfsmMatchDetailsFree")]
		private static extern void NfsmMatchDetailsFree(IntPtr pMatchDetails);

		[DllImport("NMatcher.dll", EntryPoint = "NfsmMatchDetailsSerialize")]
		private static extern int NfsmMatchDetailsSerialize(IntPtr pMatchDetails, out IntPtr buffer, out UIntPtr bufferLength);

		[DllImport("NMatcher.dll", EntryPoint = "NfsmMatchDetailsSerializeToStream")]
		private static extern int NfsmMatchDetailsSerializeToStream(IntPtr pMatchDetails, IntPtr hStream);

		private MatchDetailsData data = new MatchDetailsData();

		protected internal NfsmMatchDetails(IntPtr pData, bool ownsData)
			: base(pData, ownsData)
		{
			// Update has to run before the collection is built, because the collection reads
			// FingerCount and Fingers from data. Since fingers is still null at this point, Update
			// skips the item refresh.
			Update();
			fingers = new NfsmFingerMatchDetailsCollection(this);
		}

		/// <summary>
		/// Lets code in the assembly outside this class hierarchy call the protected Check.
		/// </summary>
		internal void CheckInternal()
		{
			Check();
		}

		internal IntPtr PData { get { return base.PData; } }

		protected override void FreeData(IntPtr pData)
		{
			NfsmMatchDetailsFree(pData);
		}

		protected override void ResetData()
		{
			data = null;
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// Items are disposed only on an explicit dispose. The reference is cleared on both
				// paths before base.Dispose runs.
				fingers.Dispose();
			}
			fingers = null;

			base.Dispose(disposing);
		}

		protected internal void Update()
		{
			UpdateData(data);
			if (fingers != null) fingers.Update();
		}

		[StructLayout(LayoutKind.Sequential)]
		protected sealed class MatchDetailsData
		{
			internal Int32 Score;
			internal Int32 FingerCount;
			internal IntPtr Fingers = IntPtr.Zero;
			public MatchDetailsData()
			{
			}
		}
		protected MatchDetailsData Data { get { Check(); return data; } }

		public NBuffer Serialize()
		{
			IntPtr buffer;
			UIntPtr bufferLength;
			NResult.Check(NfsmMatchDetailsSerialize(PData, out buffer, out bufferLength));
			GC.KeepAlive(this);
			return NBuffer.Wrap(buffer, bufferLength);
		}

		public void Serialize(Stream stream)
		{
			using (NStream nStream = NStream.FromStream(stream, false))
			{
				NResult.Check(NfsmMatchDetailsSerializeToStream(PData, nStream.Handle));
			GC.KeepAlive(this);
			}
		}

		public int Score { get { return Data.Score; } }

		public NfsmFingerMatchDetailsCollection Fingers { get { Check(); return fingers; } }

		NfsmFingerMatchDetailsCollection fingers = null;
		/// <summary>
		/// Read-only view over the items built from the owner's native array. Its size is fixed at
		/// construction, and every mutating IList member throws NotSupportedException after the
		/// owner's check.
		/// </summary>
		[Serializable]
		public sealed class NfsmFingerMatchDetailsCollection : IList
		{
			private NfsmMatchDetails owner;
			private NfsmFingerMatchDetails[] items;

			internal NfsmFingerMatchDetailsCollection(NfsmMatchDetails owner)
			{
				this.owner = owner;
				int count = owner.data.FingerCount;
				items = new NfsmFingerMatchDetails[count];
				IntPtr pData = owner.data.Fingers;
				// A single pData cursor is passed by ref to each item constructor in turn,
				// starting at the Fingers pointer. A FingerCount of 0 leaves an empty array and
				// runs no constructor.
				for (int i = 0; i != count; i++)
				{
					items[i] = new NfsmFingerMatchDetails(ref pData, owner);
				}
			}

			internal void Dispose()
			{
				for (int i = 0, count = items.Length; i != count; i++)
				{
					items[i].Dispose();
				}
				// Once items is null, any later member that reads items.Length or indexes it will
				// throw.
				items = null;
			}

			internal void Update()
			{
				for (int i = 0, count = items.Length; i != count; i++)
				{
					items[i].Update();
				}
			}

			public bool Contains(NfsmFingerMatchDetails value)
			{
				return IndexOf(value) != -1;
			}

			public int IndexOf(NfsmFingerMatchDetails value)
			{
				owner.Check();
				for (int i = 0, count = items.Length; i != count; i++)
				{
					if (items[i] == value) return i;
				}
				return -1;
			}

			public NfsmFingerMatchDetails this[int index]
			{
				get
				{
					owner.Check();
					// An out-of-range index surfaces as the array's IndexOutOfRangeException.
					return items[index];
				}
			}

			bool IList.IsReadOnly { get { owner.Check(); return true; } }

			object IList.this[int index]
			{
				get
				{
					return this[index];
				}
				set
				{
					owner.Check();
					throw new NotSupportedException();
				}
			}

			void IList.RemoveAt(int index)
			{
				owner.Check();
				throw new NotSupportedException();
			}

			void IList.Insert(int index, object value)
			{
				owner.Check();
				throw new NotSupportedException();
			}

			void IList.Remove(object value)
			{
				owner.Check();
				throw new NotSupportedException();
			}

			bool IList.Contains(object value)
			{
				owner.Check();
				// The cast throws InvalidCastException for a value of another type, while null
				// passes through to IndexOf.
				return Contains((NfsmFingerMatchDetails)value);
			}

			void IList.Clear()
			{
				owner.Check();
				throw new NotSupportedException();
			}

			int IList.IndexOf(object value)
			{
				// Unlike IList.Contains, this member calls no Check itself; the check happens
				// inside IndexOf.
				return IndexOf((NfsmFingerMatchDetails)value);
			}

			int IList.Add(object value)
			{
				owner.Check();
				throw new NotSupportedException();
			}

			bool IList.IsFixedSize { get { owner.Check(); return true; } }

			bool ICollection.IsSynchronized { get { owner.Check(); return false; } }

			public int Count { get { owner.Check(); return items.Length; } }

			void ICollection.CopyTo(Array array, int index)
			{
				owner.Check();
				items.CopyTo(array, index);
			}

			object ICollection.SyncRoot { get { owner.Check(); return items; } }

			public IEnumerator GetEnumerator()
			{
				owner.Check();
				return items.GetEnumerator();
			}
		}
	}
}
