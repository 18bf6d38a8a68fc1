/*
 * Wraps a native template header that holds a record count and a pointer to an array of record
 * headers, and exposes those records as a read-only list of NFRecordInfo. The constructor builds
 * the RecordInfoCollection at once, and it copies each native record into its own RecordInfo by
 * stepping the pointer forward one struct size at a time. Every collection member calls the
 * owner's Check() first, and each mutating IList member throws NotSupportedException. Disposing
 * the template detaches and disposes each record, then drops the collection before the base
 * disposal runs.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections;

namespace Neurotec.Biometrics
{
	#region NFTemplateInfo

	public class NFTemplateInfo : NInfo
	{
		#region Nested types

		#region RecordInfoCollection

		public sealed class RecordInfoCollection : MarshalByRefObject, IList
		{
			private NFTemplateInfo owner;
			private RecordInfo[] items;

			internal RecordInfoCollection(NFTemplateInfo owner)
			{
				this.owner = owner;
				// A RecordCount of 0 gives an empty array, and the native pointer is never read. A
				// negative count makes the array allocation throw.
				int count = owner.data.RecordCount;
				this.items = new RecordInfo[count];
				IntPtr data = owner.data.RecordInfos;
				for (int i = 0; i != count; i++)
				{
					// The constructor advances data by one record each time, so the records must
					// sit contiguously in native memory.
					items[i] = new RecordInfo(ref data, owner);
				}
			}

			internal void Dispose()
			{
				// Each record's owner is cleared before its Dispose call, so its IsOwned override
				// already returns false during that call.
				for (int i = 0, count = items.Length; i != count; i++)
				{
					items[i].owner = null;
					items[i].Dispose();
				}
				items = null;
			}

			public bool Contains(NFRecordInfo value)
			{
				return IndexOf(value) != -1;
			}

			public int IndexOf(NFRecordInfo value)
			{
				owner.Check();
				for (int i = 0, count = items.Length; i != count; i++)
				{
					// Matching is by reference, so an NFRecordInfo from another template returns
					// -1 even when its fields are equal.
					if (items[i] == value) return i;
				}
				return -1;
			}

			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1819:PropertiesShouldNotReturnArrays")]
			public NFRecordInfo this[int index]
			{
				get
				{
					owner.Check();
					return items[index];
				}
			}

			#region IList Members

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
				// The cast throws InvalidCastException for an object that is not an NFRecordInfo,
				// rather than returning false.
				return Contains((NFRecordInfo)value);
			}

			void IList.Clear()
			{
				owner.Check();
				throw new NotSupportedException();
			}

			int IList.IndexOf(object value)
			{
				return IndexOf((NFRecordInfo)value);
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

			#region ICollection Members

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
				items.CopyTo(array, index);
			}

			object ICollection.SyncRoot
			{
				get
				{
					owner.Check();
					return items;
				}
			}

			#endregion

			#region IEnumerable Members

			public IEnumerator GetEnumerator()
			{
				owner.Check();
				return items.GetEnumerator();
			}

			#endregion
		}		

		#endregion

		#region RecordInfo

		private sealed class RecordInfo : NFRecordInfo
		{
			internal NFTemplateInfo owner;

			private static InfoData Create(ref IntPtr data)
			{
				InfoData info = new InfoData();
				Marshal.PtrToStructure(data, info);
				// Marshal.SizeOf gives the unmanaged size of the struct, including padding. With n
				// as that size, three records start at data, data+n and data+2n.
				data = (IntPtr)(data.ToInt64() + Marshal.SizeOf(typeof(InfoData)));
				return info;
			}

			/// <summary>
			/// Create runs before the base constructor, so the caller's pointer already points at
			/// the next record by the time this body runs.
			/// </summary>
			public RecordInfo(ref IntPtr data, NFTemplateInfo owner) : base(Create(ref data), false)
			{
				this.owner = owner;
			}

			protected override bool IsOwned { get { return owner != null; } }
		}

		#endregion

		#endregion

		#region Extern methods

		[DllImport("NTemplate.dll")]
		private static extern void NFTemplateInfoDispose
		(
			[In][MarshalAs(UnmanagedType.LPStruct)] InfoData info
		);

		#endregion

		protected internal NFTemplateInfo(InfoData data, bool ownsData) : base(ownsData)
		{
			this.data = data;
			// The collection reads RecordCount and RecordInfos from data, so data must be assigned
			// before this line.
			recordInfos = new RecordInfoCollection(this);
		}

		#region Private fields

		/* Data */
		private InfoData data;
		private RecordInfoCollection recordInfos;

		#endregion

		#region Protected properties

		protected InfoData Data
		{
			get
			{
				Check();
				return data;
			}
		}

		#endregion

		#region Public properties

		public byte MajorVersion
		{
			get
			{
				return Data.MajorVersion;
			}
		}

		public byte MinorVersion
		{
			get
			{
				return Data.MinorVersion;
			}
		}

		public uint Size
		{
			get
			{
				return Data.Size;
			}
		}

		public byte HeaderSize
		{
			get
			{
				return Data.HeaderSize;
			}
		}

		public RecordInfoCollection RecordInfos
		{
			get
			{
				Check();
				return recordInfos;
			}
		}

		#endregion

		#region Data

		[StructLayout(LayoutKind.Sequential)]
		protected internal sealed class InfoData
		{
			internal Byte MajorVersion;
			internal Byte MinorVersion;
			/// <summary>
			/// Size is 32 bits here but 16 bits in NFRecordInfo.InfoData, so the two layouts differ
			/// in size and offsets.
			/// </summary>
			internal UInt32 Size;
			internal Byte HeaderSize;
			internal Int32 RecordCount;
			internal IntPtr RecordInfos = IntPtr.Zero;

			public InfoData()
			{
			}
		}

		#endregion

		protected override void DisposeData()
		{
			NFTemplateInfoDispose(data);
		}

		protected override void ResetData()
		{
			data = null;
		}

		/// <summary>
		/// Records are disposed only when disposing is true. The collection reference is dropped on
		/// both paths before the base class runs its own disposal.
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
	}

	#endregion
}
