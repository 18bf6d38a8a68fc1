/*
 * Wraps a native match-details record from NMatcher.dll that carries a score, a matched index and
 * an array of sub-entries. NlsmMatchDetails copies the record's fixed fields into MatchDetailsData
 * through Update. It then builds NlsmFaceMatchDetailsCollection, which walks the native Faces
 * array and creates one NlsmFaceMatchDetails per element. Each element keeps the address of its
 * native slot and copies that slot into its own FaceMatchDetailsData with Marshal.PtrToStructure,
 * so a refresh through the owner's Update rereads every element in place. Element getters and
 * collection members call back into the owner's check, and Dispose clears the elements before
 * base.Dispose runs.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.IO;

namespace Neurotec.Biometrics
{
	/// <summary>
	/// Reads one element of the owner's native array in place and frees nothing native itself. Its
	/// getters defer to the owner's CheckInternal.
	/// </summary>
	public sealed class NlsmFaceMatchDetails : MarshalByRefObject
	{
		private NlsmMatchDetails owner;

		private IntPtr pData;
		private FaceMatchDetailsData data = new FaceMatchDetailsData();

		internal NlsmFaceMatchDetails(ref IntPtr pData, NlsmMatchDetails owner)
		{
			this.owner = owner;
			// The address is stored so that Update can reread the same slot later.
			this.pData = pData;
			Update();
			// Advances the caller's cursor past this element by the marshalled size of
			// FaceMatchDetailsData. A Double plus an Int32, padded to 8-byte alignment, gives 16
			// bytes, so elements are read at Faces, Faces+16, Faces+32, and so on.
			pData = new IntPtr(pData.ToInt64() + Marshal.SizeOf(typeof(FaceMatchDetailsData)));
		}

		internal void Dispose()
		{
			// Only the managed copy is dropped; nothing native is freed here.
			data = null;
		}

		internal void Update()
		{
			// Fills the existing data object's fields from the native slot instead of allocating a
			// new object.
			Marshal.PtrToStructure(pData, data);
		}

        /// <summary>
        /// Field order and types must match the native element, because PtrToStructure reads the
        /// fields in sequence and the struct's size also sets the cursor step in the constructor.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        private sealed class FaceMatchDetailsData
        {
            internal Double Score = 0;
            internal Int32 MatchedIndex = 0;
            public FaceMatchDetailsData()
            {
            }
        }

		public double Score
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
	}

	public class NlsmMatchDetails : NInfoObject
	{
		[DllImport("NMatcher.dll", EntryPoint = "NlsmMatchDetailsDeserialize")]
		private static extern int NlsmMatchDetailsDeserialize(IntPtr buffer, UIntPtr bufferLength, out IntPtr pMatchDetails);

		public static NlsmMatchDetails Deserialize(IntPtr buffer, int bufferLength)
		{
			if (bufferLength < 0)
			{
				throw new ArgumentOutOfRangeException("bufferLength", "bufferLength is less than zero");
			}
			IntPtr pMatchDetails;
			NResult.Check(NlsmMatchDetailsDeserialize(buffer, new UIntPtr((uint)bufferLength), out pMatchDetails));
			return new NlsmMatchDetails(pMatchDetails, true);
		}

		public static NlsmMatchDetails Deserialize(byte[] buffer)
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

		[DllImport("NMatcher.dll", EntryPoint = "NlsmMatchDetailsDeserializeFromStream")]
		private static extern int NlsmMatchDetailsDeserializeFromStream(IntPtr hStream, out IntPtr pMatchDetails);

		public static NlsmMatchDetails Deserialize(Stream stream)
		{
			using (NStream nStream = NStream.FromStream(stream, false))
			{
				IntPtr pMatchDetails;
				NResult.Check(NlsmMatchDetailsDeserializeFromStream(nStream.Handle, out pMatchDetails));
				return new NlsmMatchDetails(pMatchDetails, true);
			}
		}

		[DllImport("NMatcher.dll", EntryPoint = "NlsmMatchDetailsFree")]
		private static extern void NlsmMatchDetailsFree(IntPtr pMatchDetails);

		[DllImport("NMatcher.dll", EntryPoint = "NlsmMatchDetailsSerialize")]
		private static extern int NlsmMatchDetailsSerialize(IntPtr pMatchDetails, out IntPtr buffer, out UIntPtr bufferLength);

		[DllImport("NMatcher.dll", EntryPoint = "NlsmMatchDetailsSerializeToStream")]
		private static extern int NlsmMatchDetailsSerializeToStream(IntPtr pMatchDetails, IntPtr hStream);

		private MatchDetailsData data = new MatchDetailsData();

		protected internal NlsmMatchDetails(IntPtr pData, bool ownsData)
			: base(pData, ownsData)
		{
			// Data is filled first because the collection sizes itself from FaceCount and starts
			// reading at Faces. Since faces is still null here, Update skips the collection
			// refresh.
			Update();
			faces = new NlsmFaceMatchDetailsCollection(this);
		}

		internal void CheckInternal()
		{
			Check();
		}

		internal IntPtr PData { get { return base.PData; } }

		protected override void FreeData(IntPtr pData)
		{
			NlsmMatchDetailsFree(pData);
		}

		protected override void ResetData()
		{
			data = null;
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// On an explicit dispose the elements drop their managed copies. The faces
				// reference is cleared either way before base.Dispose runs.
				faces.Dispose();
			}
			faces = null;

			base.Dispose(disposing);
		}

		protected internal void Update()
		{
			UpdateData(data);
			if (faces != null) faces.Update();
		}

		/// <summary>
		/// Field order and types follow the native record under sequential layout. FaceCount and
		/// Faces are the two fields the collection uses to locate its elements.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		protected sealed class MatchDetailsData
		{
			internal Double Score;
			internal Int32 MatchedIndex;
			internal Int32 FaceCount;
			internal IntPtr Faces = IntPtr.Zero;
			public MatchDetailsData()
			{
			}
		}
		protected MatchDetailsData Data { get { Check(); return data; } }

		public NBuffer Serialize()
		{
			IntPtr buffer;
			UIntPtr bufferLength;
			NResult.Check(NlsmMatchDetailsSerialize(PData, out buffer, out bufferLength));
			GC.KeepAlive(this);
			return NBuffer.Wrap(buffer, bufferLength);
		}

		public void Serialize(Stream stream)
		{
			using (NStream nStream = NStream.FromStream(stream, false))
			{
				NResult.Check(NlsmMatchDetailsSerializeToStream(PData, nStream.Handle));
			GC.KeepAlive(this);
			}
		}

		public double Score { get { return Data.Score; } }

		public int MatchedIndex { get { return Data.MatchedIndex; } }

		public NlsmFaceMatchDetailsCollection Faces { get { Check(); return faces; } }

		NlsmFaceMatchDetailsCollection faces = null;
		[Serializable]
		public sealed class NlsmFaceMatchDetailsCollection : IList
		{
			private NlsmMatchDetails owner;
			private NlsmFaceMatchDetails[] items;

			internal NlsmFaceMatchDetailsCollection(NlsmMatchDetails owner)
			{
				this.owner = owner;
				int count = owner.data.FaceCount;
				items = new NlsmFaceMatchDetails[count];
				IntPtr pData = owner.data.Faces;
				// One cursor, starting at Faces, is passed by ref to each element, which reads its
				// slot and moves the cursor on. A count of 0 builds an empty collection without
				// reading Faces.
				for (int i = 0; i != count; i++)
				{
					items[i] = new NlsmFaceMatchDetails(ref pData, owner);
				}
			}

			internal void Dispose()
			{
				for (int i = 0, count = items.Length; i != count; i++)
				{
					items[i].Dispose();
				}
				items = null;
			}

			internal void Update()
			{
				for (int i = 0, count = items.Length; i != count; i++)
				{
					items[i].Update();
				}
			}

			public bool Contains(NlsmFaceMatchDetails value)
			{
				return IndexOf(value) != -1;
			}

			public int IndexOf(NlsmFaceMatchDetails value)
			{
				owner.Check();
				for (int i = 0, count = items.Length; i != count; i++)
				{
					// NlsmFaceMatchDetails defines no equality operator, so this matches by
					// reference, and only the instances handed out by this collection are found.
					if (items[i] == value) return i;
				}
				return -1;
			}

			public NlsmFaceMatchDetails this[int index]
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
				// The cast throws InvalidCastException for a value of another type. A null value
				// reaches IndexOf and returns -1, because no item is null.
				return Contains((NlsmFaceMatchDetails)value);
			}

			void IList.Clear()
			{
				owner.Check();
				throw new NotSupportedException();
			}

			int IList.IndexOf(object value)
			{
				return IndexOf((NlsmFaceMatchDetails)value);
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

			/// <summary>
			/// SyncRoot returns the items array itself, so locking on it locks the collection's
			/// backing store.
			/// </summary>
			object ICollection.SyncRoot { get { owner.Check(); return items; } }

			public IEnumerator GetEnumerator()
			{
				owner.Check();
				return items.GetEnumerator();
			}
		}
	}
}
