/*
 * Wraps a native template descriptor and, when constructed, builds a fixed list of record
 * descriptors from the native array that the descriptor points to. The constructor copies
 * RecordCount structs into RecordInfo wrappers, which do not own their data and hold a
 * back-reference to the template. Dispose(true) clears those references and disposes each record
 * before base disposal. Every IList member that would change the list throws
 * NotSupportedException.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections;

namespace Neurotec.Biometrics
{
	public class NETemplateInfo : NInfo
	{
		protected internal NETemplateInfo(InfoData data, bool ownsData) : base(ownsData)
		{
			this.data = data;
			// This must run after data is assigned, because the collection constructor reads
			// RecordCount and RecordInfos from owner.data.
			recordInfos = new RecordInfoCollection(this);
		}

		protected InfoData Data
		{
			get
			{
				Check();
				return data;
			}
		}

		[DllImport("NTemplate.dll", EntryPoint = "NETemplateInfoDispose")]
		private static extern void NETemplateInfoDispose([MarshalAs(UnmanagedType.LPStruct)] InfoData info);
		protected override void DisposeData()
		{
			NETemplateInfoDispose(data);
		}

		protected override void ResetData()
		{
			data = null;
		}

		/// <summary>
		/// Records are disposed only on an explicit dispose; on the finalizer path the collection
		/// reference is simply dropped before the base class runs.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				recordInfos.Dispose();
			}
			recordInfos = null;
			base.Dispose(disposing);
		}

		public byte MajorVersion { get { return Data.MajorVersion; } }
		public byte MinorVersion { get { return Data.MinorVersion; } }
		public uint Size { get { return Data.Size; } }
		public byte HeaderSize { get { return Data.HeaderSize; } }

		public RecordInfoCollection RecordInfos
		{
			get
			{
				Check();
				return recordInfos;
			}
		}

		private NETemplateInfo.InfoData data;
		private NETemplateInfo.RecordInfoCollection recordInfos;

		private sealed class RecordInfo : NERecordInfo
		{
			internal NETemplateInfo owner;

			/// <summary>
			/// Copies the struct at the cursor into a new managed InfoData. For example, if the
			/// marshaled size is 6 bytes, a cursor at p reads the record at p and is left at p+6.
			/// </summary>
			private static NERecordInfo.InfoData Create(ref IntPtr data)
			{
				NERecordInfo.InfoData info = new NERecordInfo.InfoData();
				Marshal.PtrToStructure(data, info);
				// Advances the cursor by exactly one marshaled record struct, so consecutive calls
				// walk a contiguous native array.
				data = (IntPtr)(data.ToInt64() + Marshal.SizeOf(typeof(NERecordInfo.InfoData)));
				return info;
			}

			/// <summary>
			/// Passing false for ownsData marks the wrapper as not owning its struct, and Create
			/// moves the caller's cursor forward before this body runs.
			/// </summary>
			public RecordInfo(ref IntPtr data, NETemplateInfo owner) : base(Create(ref data), false)
			{
				this.owner = owner;
			}

			protected override bool IsOwned
			{
				get { return owner != null; }
			}
		}

		[StructLayout(LayoutKind.Sequential)]
		protected internal sealed class InfoData 
		{
			internal byte MajorVersion;
			internal byte MinorVersion;
			internal uint Size;
			internal byte HeaderSize;
			/// <summary>
			/// Gives the number of contiguous record structs at RecordInfos; the collection reads
			/// exactly this many.
			/// </summary>
			internal int RecordCount;
			internal IntPtr RecordInfos = IntPtr.Zero;
		}

		public sealed class RecordInfoCollection : MarshalByRefObject, IList, ICollection, IEnumerable
		{
			internal RecordInfoCollection(NETemplateInfo owner)
			{
				this.owner = owner;
				int count = owner.data.RecordCount;
				this.items = new RecordInfo[count];
				IntPtr data = owner.data.RecordInfos;
				// When RecordCount is zero the list is empty and the RecordInfos pointer is never
				// read.
				for (int i = 0; i != count; i++)
				{
					// Each call reads one struct and moves data forward, so items[i] holds the
					// i-th native record.
					items[i] = new RecordInfo(ref data, owner);
				}
			}

			internal void Dispose()
			{
				int count = this.items.Length;
				for (int i = 0; i != count; i++)
				{
					// Clearing owner first makes IsOwned return false before the record is
					// disposed.
					this.items[i].owner = null;
					this.items[i].Dispose();
				}
				this.items = null;
			}

			public bool Contains(NERecordInfo value)
			{
				return IndexOf(value) != -1;
			}

			/// <summary>
			/// The search compares references, so only the wrapper instances held in this list can
			/// be found.
			/// </summary>
			public int IndexOf(NERecordInfo value)
			{
				owner.Check();
				int count = this.items.Length;
				for (int i = 0; i != count; i++)
				{
					if (this.items[i] == value)
					{
						return i;
					}
				}
				return -1;
			}

			public NERecordInfo this[int index]
			{
				get
				{
					owner.Check();
					return this.items[index];
				}
			}

			#region ListCollection Members

			bool IList.IsReadOnly
			{
				get
				{
					owner.Check();
					return true;
				}
			}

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
				// A non-null value of another type throws InvalidCastException, and null returns
				// false.
				return Contains((NERecordInfo)value);
			}

			void IList.Clear()
			{
				owner.Check();
				throw new NotSupportedException();
			}

			int IList.IndexOf(object value)
			{
				return IndexOf((NERecordInfo)value);
			}

			int IList.Add(object value)
			{
				owner.Check();
				throw new NotSupportedException();
			}

			bool IList.IsFixedSize
			{
				get
				{
					owner.Check();
					return true;
				}
			}

			#endregion

			#region ICollectionMembers

			bool ICollection.IsSynchronized
			{
				get
				{
					owner.Check();
					return false;
				}
			}

			public int Count
			{
				get
				{
					owner.Check();
					return items.Length;
				}
			}

			void ICollection.CopyTo(Array array, int index)
			{
				owner.Check();
				this.items.CopyTo(array, index);
			}

			object ICollection.SyncRoot
			{
				get
				{
					owner.Check();
					return this.items;
				}
			}

			#endregion

			#region IEnumerable members

			/// <summary>
			/// Enumerates the internal array directly, so no Check() runs while items are iterated.
			/// </summary>
			public IEnumerator GetEnumerator()
			{
				owner.Check();
				return this.items.GetEnumerator();
			}

			#endregion

			private NETemplateInfo owner;
			private RecordInfo[] items;
		}
	}
}
