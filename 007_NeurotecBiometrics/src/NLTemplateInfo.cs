using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace Neurotec.Biometrics
{
	#region NLTemplateInfo

	/// <summary>
	/// Provides information about template.
	/// </summary>
	/// <remarks>
	/// See <see href="NTemplate.html">NTemplate</see> module overview for more information and examples of usage.
	/// </remarks>
	public class NLTemplateInfo : NInfo
	{
		#region Nested classes

		/// <summary>
		/// Wraps one record entry inside the parent template's native info block; it never frees
		/// native memory itself while an owner is set.
		/// </summary>
		private sealed class RecordInfo : NLRecordInfo
		{
			internal NLTemplateInfo owner;

			/// <summary>
			/// Reads one record struct at the cursor and advances the cursor by the managed struct
			/// size, so consecutive calls walk a packed native array in order.
			/// </summary>
			private static NLRecordInfo.InfoData Create(ref IntPtr data)
			{
				NLRecordInfo.InfoData info = new NLRecordInfo.InfoData();
				System.Runtime.InteropServices.Marshal.PtrToStructure(data, info);
				// Advancing by Marshal.SizeOf assumes the native array stride equals the
				// sequential managed layout; changing InfoData fields changes the stride.
				data = new IntPtr((long)data + System.Runtime.InteropServices.Marshal.SizeOf(typeof(NLRecordInfo.InfoData)));
				return info;
			}

			public RecordInfo(ref IntPtr data, NLTemplateInfo owner)
				: base(Create(ref data), false)
			{
				this.owner = owner;
			}

			/// <summary>
			/// While the parent template info holds this entry, it counts as owned; the parent
			/// clears owner before disposing so each entry is released on its own terms.
			/// </summary>
			protected override bool IsOwned
			{
				get { return owner != null; }
			}
		}

		/// <summary>
		/// Field order and types must match the native struct exactly because it is filled and
		/// freed by native code through sequential layout.
		/// </summary>
		[System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)]
		protected internal sealed class InfoData
		{
			internal byte MajorVersion = 0;
			internal byte MinorVersion = 0;
			internal uint Size = 0;
			internal byte HeaderSize = 0;
			internal int RecordCount = 0;
			/// <summary>
			/// Points at RecordCount consecutive NLRecordInfo.InfoData structs in native memory,
			/// read by RecordInfoCollection.
			/// </summary>
			internal IntPtr RecordInfos = IntPtr.Zero;
		}

		/// <summary>
		/// Collection of record infos.
		/// </summary>
		public sealed class RecordInfoCollection : MarshalByRefObject, IList
		{
			private NLTemplateInfo owner;
			private RecordInfo[] items;

			/// <summary>
			/// Snapshots all record entries once at construction; the collection is fixed size and
			/// never re-reads native memory afterwards.
			/// </summary>
			internal RecordInfoCollection(NLTemplateInfo owner)
			{
				this.owner = owner;

				int length = owner.data.RecordCount;
				items = new RecordInfo[length];
				IntPtr pinfo = owner.data.RecordInfos;
				// A RecordCount of zero yields an empty array without touching RecordInfos.
				for (int i = 0; i != length; i++)
				{
					items[i] = new RecordInfo(ref pinfo, owner);
				}
			}

			/// <summary>
			/// Owner is cleared before Dispose so IsOwned turns false for the entry's own disposal;
			/// after this call the items array is null and any member access would fail.
			/// </summary>
			internal void Dispose()
			{
				for (int i = 0, length = items.Length; i != length; i++)
				{
					items[i].owner = null;
					items[i].Dispose();
				}
				items = null;
			}

			/// <summary>
			/// Determines whether the collection contains a specific value.
			/// </summary>
			public bool Contains(NLRecordInfo value)
			{
				return IndexOf(value) != -1;
			}

			/// <summary>
			/// Determines the index of a specific item in the collection.
			/// </summary>
			public int IndexOf(NLRecordInfo value)
			{
				// Check on the owner makes every member throw once the template info is disposed
				// instead of reading released data.
				owner.Check();

				for (int i = 0, length = items.Length; i != length; i++)
				{
					// Compares references, so only the exact entry instances handed out by this
					// collection are found.
					if (items[i] == value) return i;
				}
				return -1;
			}

			/// <summary>
			/// Gets the element at the specified index.
			/// </summary>
			public NLRecordInfo this[int index]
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
				owner.Check();
				return Contains((NLRecordInfo)value);
			}

			void IList.Clear()
			{
				owner.Check();
				throw new NotSupportedException();
			}

			/// <summary>
			/// Unlike the other IList members this relies on IndexOf for the disposed check; a
			/// non-NLRecordInfo argument throws InvalidCastException.
			/// </summary>
			int IList.IndexOf(object value)
			{
				return IndexOf((NLRecordInfo)value);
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

			/// <summary>
			/// Gets number of items in the collection.
			/// </summary>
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

					// The internal array doubles as the sync root, so locking on it locks the same
					// object the enumerator walks.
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

		#region Fields

		private InfoData data;
		private RecordInfoCollection recordInfos;

		#endregion // Fields

		#region External delegates

		[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
		private static extern void NLTemplateInfoDispose([MarshalAs(UnmanagedType.LPStruct)]InfoData info);

		#endregion // External delegates

		#region Constructor

		/// <summary>
		/// The record collection is built here from data, so data must already be filled by native
		/// code when this runs.
		/// </summary>
		protected internal NLTemplateInfo(InfoData data, bool ownsData)
			: base(ownsData)
		{
			this.data = data;
			recordInfos = new RecordInfoCollection(this);
		}

		#endregion // Constructor

		#region Properties

		protected InfoData Data
		{
			get
			{
				Check();
				return data;
			}
		}

		#endregion // Properties

		#region Overrides

		/// <summary>
		/// Passes the managed struct back so the native side can release what it allocated for the
		/// record infos.
		/// </summary>
		protected override void DisposeData()
		{
			NLTemplateInfoDispose(data);
		}

		protected override void ResetData()
		{
			data = null;
		}

		/// <summary>
		/// Record entries are disposed only on explicit Dispose; on finalization they are just
		/// dropped, leaving their finalizers to run.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// Record entries go first, while the native block they point into is still alive;
				// base.Dispose then frees that block.
				recordInfos.Dispose();
			}
			recordInfos = null;
			base.Dispose(disposing);
		}

		#endregion // Overrides

		#region Public properties

		/// <summary>
		/// Gets the major version of the template.
		/// </summary>
		public byte MajorVersion
		{
			get { return Data.MajorVersion; }
		}

		/// <summary>
		/// Gets the minor version of the template.
		/// </summary>
		public byte MinorVersion
		{
			get { return Data.MinorVersion; }
		}

		/// <summary>
		/// Gets the size in bytes of the whole template, including header and all records.
		/// </summary>
		public uint Size
		{
			get { return Data.Size; }
		}

		/// <summary>
		/// Gets the size in bytes of the header.
		/// </summary>
		public byte HeaderSize
		{
			get { return Data.HeaderSize; }
		}

		/// <summary>
		/// Gets the collection of record infos.
		/// </summary>
		public RecordInfoCollection RecordInfos
		{
			get
			{
				Check();
				return recordInfos;
			}
		}

		#endregion
	}

	#endregion

	#region NLRecordInfo
	/// <summary>
	/// Provides information about template record.
	/// </summary>
	/// <remarks>
	/// See <see href="NTemplate.html">NTemplate</see> module overview for more information and examples of usage.
	/// </remarks>
	public class NLRecordInfo : NInfo
	{
		/// <summary>
		/// Layout must match the native record info struct; its SizeOf is the stride used when
		/// walking the template's record array.
		/// </summary>
		[System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)]
		protected internal sealed class InfoData
		{
			internal byte MajorVersion = 0;
			internal byte MinorVersion = 0;
			/// <summary>
			/// Sixteen bits, so a record reported here is at most 65535 bytes.
			/// </summary>
			internal ushort Size = 0;
			internal byte HeaderSize = 0;
		}

		#region Fields

		private InfoData data;

		#endregion // Fields

		#region External delegates

		[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
		private static extern void NLRecordInfoDispose([MarshalAs(UnmanagedType.LPStruct)]InfoData info);

		#endregion // External delegates

		#region Constructor

		protected internal NLRecordInfo(InfoData data, bool ownsData)
			: base(ownsData)
		{
			this.data = data;
		}

		#endregion // Constructor

		#region Properties

		protected InfoData Data
		{
			get
			{
				Check();
				return data;
			}
		}

		#endregion // Properties

		#region Overrides

		protected override void DisposeData()
		{
			NLRecordInfoDispose(data);
		}

		protected override void ResetData()
		{
			data = null;
		}

		#endregion // Overrides

		#region Public properties

		/// <summary>
		/// Gets the major version of the record.
		/// </summary>
		public byte MajorVersion
		{
			get { return Data.MajorVersion; }
		}

		/// <summary>
		/// Gets the minor version of the record.
		/// </summary>
		public byte MinorVersion
		{
			get { return Data.MinorVersion; }
		}

		/// <summary>
		/// Gets the size in bytes of the record. The length of the record can 't be greater than 65535 bytes.
		/// </summary>
		public ushort Size
		{
			get { return Data.Size; }
		}

		/// <summary>
		/// Gets the size in bytes of the record header.
		/// </summary>
		public byte HeaderSize
		{
			get { return Data.HeaderSize; }
		}

		#endregion
	}

	#endregion NLRecordInfo
}
