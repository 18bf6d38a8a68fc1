/*
 * Wraps a native template handle from NTemplate.dll and exposes its records as a managed
 * collection. Constructors create the native template either empty or from a serialized buffer,
 * with byte arrays pinned only for the length of the call. The protected constructor then builds a
 * RecordCollection that mirrors the native records in index order. Static methods work directly on
 * serialized buffers without a template object: sizing, packing, unpacking, validating and
 * counting records. Each instance call that passes a Handle is followed by GC.KeepAlive, so the
 * managed owner cannot be finalized and its handle freed while native code is still using it.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace Neurotec.Biometrics
{
	#region NLTemplate

	/// <summary>
	/// Owns one native template handle, which is freed through FreeHandle, plus the
	/// RecordCollection built from it; Clone returns an independent native copy.
	/// </summary>
	public class NLTemplate : NObject, ICloneable
	{
		#region Nested types

		/// <summary>
		/// Record wrappers are created with ownsHandle false because the record memory belongs to
		/// the native template; each wrapper only keeps a reference to the template that holds it.
		/// </summary>
		private sealed class Record : NLRecord
		{
			/// <summary>
			/// Set while the record sits in a collection; RemoveInternal clears it just before
			/// disposing, so IsOwned already reads false by then.
			/// </summary>
			internal NLTemplate owner;
			public Record(IntPtr handle, NLTemplate owner)
				: base(handle, false)
			{
				this.owner = owner;
			}

			/// <summary>
			/// True only while the wrapper is still attached to a template.
			/// </summary>
			protected override bool IsOwned
			{
				get { return owner != null; }
			}
		}

		/// <summary>
		/// This class provides record collection manipulation methods.
		/// </summary>	
		/// <remarks>
		/// See <see href="NTemplate.html">"NTemplate"</see> module overview for usage of this module.
		/// </remarks>
		[Serializable]
		public sealed class RecordCollection : CollectionBase
		{
			#region External delegates

			/// <summary>
			/// Each of these native calls returns an int status code that is passed to
			/// NResult.Check; values come back through out parameters.
			/// </summary>
			[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
			private static extern int NLTemplateGetRecordCount(IntPtr hTemplate, out int value);

			[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
			private static extern int NLTemplateGetRecord(IntPtr hTemplate, int index, out IntPtr value);

			[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
			private static extern int NLTemplateGetRecordCapacity(IntPtr hTemplate, out int value);

			[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
			private static extern int NLTemplateSetRecordCapacity(IntPtr hTemplate, int value);

			[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
			private static extern int NLTemplateAddRecord(IntPtr hTemplate, uint flags, out IntPtr hRecord);

			[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
			private static extern int NLTemplateAddRecordFromMemory(IntPtr hTemplate, IntPtr buffer, UIntPtr bufferSize, uint flags, out IntPtr hRecord);

			[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
			private static extern int NLTemplateAddRecordCopy(IntPtr hTemplate, IntPtr hSrcRecord, out IntPtr hRecord);

			[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
			private static extern int NLTemplateRemoveRecord(IntPtr hTemplate, int index);

			[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
			private static extern int NLTemplateClearRecords(IntPtr hTemplate);

			#endregion // External delegates

			#region Fields

			/// <summary>
			/// The template whose native handle every collection operation targets; it is also
			/// handed to each Record wrapper.
			/// </summary>
			private NLTemplate owner;

			#endregion // Fields

			#region Constructor

			/// <summary>
			/// Mirrors the native records in native order, so that managed index i and native index
			/// i always refer to the same record. OnRemove depends on this, because it forwards the
			/// managed index unchanged to NLTemplateRemoveRecord.
			/// </summary>
			internal RecordCollection(NLTemplate owner)
			{
				this.owner = owner;
				// Capacity is synced before the loop so that InnerList does not regrow while the
				// existing records are appended.
				UpdateCapacity();

				int length;
				NResult.Check(NLTemplateGetRecordCount(owner.Handle, out length));
				for (int i = 0; i != length; i++)
				{
					IntPtr hRecord;
					NResult.Check(NLTemplateGetRecord(owner.Handle, i, out hRecord));
					// Uses the private IntPtr overload, which writes to InnerList directly and
					// bypasses OnInsert, since OnInsert always throws.
					Add(hRecord);
				}
			}

			#endregion // Constructor

			#region Manipulation methods

			/// <summary>
			/// Copies the native capacity into InnerList.Capacity so the managed list reserves the
			/// same number of slots; it is called again after every operation that may change the
			/// native capacity.
			/// </summary>
			private void UpdateCapacity()
			{
				int capacity;
				NResult.Check(NLTemplateGetRecordCapacity(owner.Handle, out capacity));
				GC.KeepAlive(owner);
				InnerList.Capacity = capacity;
			}

			/// <summary>
			/// Appends to the end of InnerList, so callers must pass a record that the native side
			/// also placed last. The public Add and AddCopy overloads do this after their native
			/// append call.
			/// </summary>
			private NLRecord Add(IntPtr hRecord)
			{
				NLRecord record = new Record(hRecord, owner);
				InnerList.Add(record);
				return record;
			}

			/// <summary>
			/// Clears owner before Dispose so the wrapper reports itself as no longer owned while
			/// it is being disposed.
			/// </summary>
			private void RemoveInternal(Record value)
			{
				value.owner = null;
				value.Dispose();
			}

			/// <summary>
			/// Disposes the wrappers but leaves them in InnerList; emptying the list is done
			/// afterward by CollectionBase.Clear or by Dispose.
			/// </summary>
			private void ClearInternal()
			{
				for (int i = 0, length = InnerList.Count; i != length; i++)
				{
					RemoveInternal((Record)InnerList[i]);
				}
			}

			/// <summary>
			/// CollectionBase.Clear calls this before emptying InnerList. The native clear runs
			/// first, so if it throws, Clear stops and the managed list still matches the native
			/// records.
			/// </summary>
			protected override void OnClear()
			{
				NResult.Check(NLTemplateClearRecords(owner.Handle));
				GC.KeepAlive(owner);

				ClearInternal();
				base.OnClear();
			}

			/// <summary>
			/// Reached through the IList Add and Insert paths inherited from CollectionBase.
			/// Records can only be added through the typed Add and AddCopy methods, so these paths
			/// always throw after owner.Check().
			/// </summary>
			protected override void OnInsert(int index, object value)
			{
				owner.Check();
				throw new NotSupportedException();
			}

			/// <summary>
			/// CollectionBase calls this before removing the entry from InnerList. The native
			/// record is removed first, so a failing native call leaves the managed entry in place
			/// and both sides stay in step.
			/// </summary>
			protected override void OnRemove(int index, object value)
			{
				NResult.Check(NLTemplateRemoveRecord(owner.Handle, index));
				GC.KeepAlive(owner);

				RemoveInternal((Record)value);
				base.OnRemove(index, value);
			}

			/// <summary>
			/// Replacing a record through the IList indexer is rejected, because a wrapper cannot
			/// be swapped without changing the native record.
			/// </summary>
			protected override void OnSet(int index, object oldValue, object newValue)
			{
				owner.Check();
				throw new NotSupportedException();
			}

			/// <summary>
			/// Adds new record to collection.
			/// </summary>
			/// <returns>Added record.</returns>
			public NLRecord Add()
			{
				// Shortcut for Add(uint) with no flags.
				return Add(0);
			}

			/// <summary>
			/// Adds new record to collection.
			/// </summary>
			/// <param name="flags">Flags that affect add behavior.</param>
			/// <returns>Added record.</returns>
			public NLRecord Add(uint flags)
			{
				// The native side appends a record and returns its handle. Capacity is re-read
				// because the append may have grown the native storage, and then the wrapper is
				// appended at the matching last index.
				IntPtr hRecord;
				NResult.Check(NLTemplateAddRecord(owner.Handle, flags, out hRecord));
				GC.KeepAlive(owner);

				UpdateCapacity();
				return Add(hRecord);
			}

			/// <summary>
			/// Adds new record to collection.
			/// </summary>
			/// <param name="buffer">Buffer which contains a record to add.</param>
			/// <returns>Added record.</returns>
			public NLRecord Add(byte[] buffer)
			{
				return Add(buffer, 0);
			}

			/// <summary>
			/// Adds new record to collection.
			/// </summary>
			/// <param name="buffer">Buffer which contains a record to add.</param>
			/// <param name="flags">Flags that affect add behavior.</param>
			/// <returns>Added record.</returns>
			public NLRecord Add(byte[] buffer, uint flags)
			{
				// The array is pinned so the GC cannot move it while native code reads from its
				// address. The finally block releases the pin whether the native call succeeds or
				// throws.
				if (buffer == null) throw new ArgumentNullException("buffer");

				System.Runtime.InteropServices.GCHandle h = System.Runtime.InteropServices.GCHandle.Alloc(buffer, System.Runtime.InteropServices.GCHandleType.Pinned);
				try
				{
					IntPtr hRecord;
					// buffer.Length is never negative, so the cast to uint keeps its value.
					NResult.Check(NLTemplateAddRecordFromMemory(owner.Handle, h.AddrOfPinnedObject(), new UIntPtr((uint)buffer.Length), flags, out hRecord));
					GC.KeepAlive(owner);

					UpdateCapacity();
					return Add(hRecord);
				}
				finally
				{
					h.Free();
				}
			}

			/// <summary>
			/// Adds new record to collection and copies data from source record.
			/// </summary>
			/// <param name="srcRecord">Record to copy.</param>
			/// <returns>Added and copied record.</returns>
			public NLRecord AddCopy(NLRecord srcRecord)
			{
				// The source may belong to another template; both the owner and srcRecord are kept
				// alive until the native copy finishes.
				if (srcRecord == null) throw new ArgumentNullException("srcRecord");

				IntPtr hRecord;
				NResult.Check(NLTemplateAddRecordCopy(owner.Handle, srcRecord.Handle, out hRecord));
				GC.KeepAlive(owner);
				GC.KeepAlive(srcRecord);

				UpdateCapacity();
				return Add(hRecord);
			}

			/// <summary>
			/// Gets or sets the number of elements that the collection can contain.
			/// </summary>
			public int Capacity
			{
				// Reads the native capacity on every access rather than InnerList.Capacity, so it
				// reflects the native side directly.
				get
				{
					int capacity;
					NResult.Check(NLTemplateGetRecordCapacity(owner.Handle, out capacity));
					GC.KeepAlive(owner);

					return capacity;
				}
				set
				{
					// Sets the native capacity first and then copies back whatever value the
					// native side actually kept, instead of assuming it equals value.
					NResult.Check(NLTemplateSetRecordCapacity(owner.Handle, value));
					GC.KeepAlive(owner);

					UpdateCapacity();
				}
			}

			/// <summary>
			/// Gets record at specified index.
			/// </summary>
			/// <param name="index">Index of record to return.</param>
			/// <returns>Record at specified index.</returns>
			public NLRecord this[int index]
			{
				get
				{
					// Read-only access to the mirrored wrapper; an index outside 0..Count-1 throws
					// from the underlying ArrayList.
					return (NLRecord)InnerList[index];
				}
			}

			#endregion // Public methods

			/// <summary>
			/// Called from NLTemplate.Dispose. It disposes the wrappers and empties the list
			/// without going through OnClear, so no native clear is issued; the native records go
			/// away when the template handle is freed.
			/// </summary>
			internal void Dispose()
			{
				ClearInternal();
				InnerList.Clear();
			}
		}

		#endregion
		#region Static

		#region Constants

		/// <summary>
		/// Unpack sizes its temporary pointer and size arrays to this count before calling native
		/// code.
		/// </summary>
		public const int MaxRecordCount = 255;
		public const uint FlagProcessFirstRecordOnly = 0x00000100;

		#endregion Constants

		#endregion // Static

		#region Fields

		/// <summary>
		/// Created once in the protected constructor and set to null in Dispose.
		/// </summary>
		private RecordCollection records;

		#endregion // Fields

		#region External delegates

		[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
		private static extern Int32 NLTemplateCalculateSize(Int32 recordCount, [System.Runtime.InteropServices.In] UIntPtr[] arRecordSizes, out UIntPtr size);

		[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
		private static extern Int32 NLTemplatePack(Int32 recordCount, [System.Runtime.InteropServices.In] IntPtr[] arRecords,
			[System.Runtime.InteropServices.In] UIntPtr[] arRecordSizes, IntPtr buffer, UIntPtr bufferSize, out UIntPtr size);

		[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
		private static extern Int32 NLTemplateUnpack(IntPtr buffer, UIntPtr bufferSize, out byte majorVersion,
			out byte minorVersion, out UInt32 size, out byte headerSize, out int recordCount,
			[System.Runtime.InteropServices.Out] IntPtr[] arRecords, [System.Runtime.InteropServices.Out] UIntPtr[] arRecordSizes);

		[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
		private static extern Int32 NLTemplateCheck(IntPtr buffer, UIntPtr bufferSize);

		[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
		private static extern Int32 NLTemplateGetRecordCountMem(IntPtr buffer, UIntPtr bufferSize, out int value);

		[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
		private static extern Int32 NLTemplateCreate(out IntPtr hTemplate);

		[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
		private static extern Int32 NLTemplateCreateFromMemory(IntPtr buffer, UIntPtr bufferSize, UInt32 flags,
			[Out, MarshalAs(UnmanagedType.LPStruct)]NLTemplateInfo.InfoData info, out IntPtr hTemplate);

		[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
		private static extern void NLTemplateFree(IntPtr hTemplate);

		[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
		private static extern Int32 NLTemplateClone(IntPtr hTemplate, out IntPtr hClonedTemplate);

		[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
		private static extern Int32 NLTemplateGetSize(IntPtr hTemplate, UInt32 flags, out UIntPtr size);

		[System.Runtime.InteropServices.DllImport("NTemplate.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
		private static extern Int32 NLTemplateSaveToMemory(IntPtr hTemplate, IntPtr buffer, UIntPtr bufferSize, UInt32 flags, out UIntPtr size);

		#endregion // External delegates

		#region Constructors

		/// <summary>
		/// Returns a fresh empty native handle; the public parameterless constructor passes it to
		/// the base class with ownsHandle true.
		/// </summary>
		private static IntPtr Create()
		{
			IntPtr handle;
			NResult.Check(NLTemplateCreate(out handle));
			return handle;
		}

		/// <summary>
		/// A negative size is rejected before the cast to uint, because -1 would otherwise become
		/// 4294967295. infoData is allocated on the managed side and filled by native code through
		/// LPStruct marshaling, then wrapped with ownsData true.
		/// </summary>
		private static IntPtr Create(IntPtr buffer, int bufferSize, UInt32 flags, out NLTemplateInfo info)
		{
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");

			NLTemplateInfo.InfoData infoData = new NLTemplateInfo.InfoData();
			IntPtr handle;
			NResult.Check(NLTemplateCreateFromMemory(buffer, new UIntPtr((uint)bufferSize), flags, infoData, out handle));
			info = new NLTemplateInfo(infoData, true);
			return handle;
		}

		/// <summary>
		/// The array stays pinned only for the Create call and is unpinned in finally, even if
		/// creation fails.
		/// </summary>
		private static IntPtr Create(byte[] buffer, uint flags, out NLTemplateInfo info)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");

			System.Runtime.InteropServices.GCHandle h = System.Runtime.InteropServices.GCHandle.Alloc(buffer, System.Runtime.InteropServices.GCHandleType.Pinned);
			try
			{
				return Create(h.AddrOfPinnedObject(), buffer.Length, flags, out info);
			}
			finally
			{
				h.Free();
			}
		}

		/// <summary>
		/// Same as the info overload, but passes null for the info structure.
		/// </summary>
		private static IntPtr Create(IntPtr buffer, int bufferSize, UInt32 flags)
		{
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");

			IntPtr handle;
			NResult.Check(NLTemplateCreateFromMemory(buffer, new UIntPtr((uint)bufferSize), flags, null, out handle));
			return handle;
		}

		private static IntPtr Create(byte[] buffer, uint flags)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");

			System.Runtime.InteropServices.GCHandle h = System.Runtime.InteropServices.GCHandle.Alloc(buffer, System.Runtime.InteropServices.GCHandleType.Pinned);
			try
			{
				return Create(h.AddrOfPinnedObject(), buffer.Length, flags);
			}
			finally
			{
				h.Free();
			}
		}

		#endregion // Constructors

		#region Static methods

		/// <summary>
		/// Rejects negative sizes, converts each size to UIntPtr, and asks native code for the
		/// packed size. The result is narrowed through uint because UIntPtr converts explicitly to
		/// uint, not to int. A null array throws, while an empty array asks for zero records.
		/// </summary>
		public static int CalculateSize(int[] recordSizes)
		{
			if (recordSizes == null) throw new ArgumentNullException("recordSizes");

			int length = recordSizes.Length;
			UIntPtr[] arRecordSizes = new UIntPtr[length];
			for (int i = 0; i != length; i++)
			{
				if (recordSizes[i] < 0) throw new ArgumentException("One of recordSizes is less than zero", "recordSizes");
				arRecordSizes[i] = new UIntPtr((uint)recordSizes[i]);
			}

			UIntPtr size;
			NResult.Check(NLTemplateCalculateSize(length, arRecordSizes, out size));
			return (int)(uint)size;
		}

		/// <summary>
		/// Null arrays are treated as empty, so Pack(null, null) packs zero records. It works in
		/// two passes: the native size is computed first, an array of exactly that length is
		/// allocated and pinned, and then the records are packed into it. The record pointers must
		/// stay valid for the whole call.
		/// </summary>
		public static byte[] Pack(IntPtr[] records, int[] recordSizes)
		{
			if (records == null) records = new IntPtr[0];
			if (recordSizes == null) recordSizes = new int[0];
			int length = records.Length;
			if (length != recordSizes.Length) throw new ArgumentException("records and recordSizes lengths do not match");

			UIntPtr[] arRecordSizes = new UIntPtr[length];
			for (int i = 0; i != length; i++)
			{
				if (recordSizes[i] < 0) throw new ArgumentException("One of recordSizes is less than zero", "recordSizes");
				arRecordSizes[i] = new UIntPtr((uint)recordSizes[i]);
			}

			UIntPtr size;
			NResult.Check(NLTemplateCalculateSize(length, arRecordSizes, out size));
			byte[] packed = new byte[(int)(uint)size];
			System.Runtime.InteropServices.GCHandle h = System.Runtime.InteropServices.GCHandle.Alloc(packed, System.Runtime.InteropServices.GCHandleType.Pinned);
			try
			{
				UIntPtr packedSize;
				NResult.Check(NLTemplatePack(length, records, arRecordSizes, h.AddrOfPinnedObject(), size, out packedSize));
				// A written size that differs from the calculated size is reported as a failure;
				// the finally block still unpins the output array.
				if (size != packedSize) throw new Exception("Packed and calculated size of NLTemplate do not match");
			}
			finally
			{
				h.Free();
			}
			return packed;
		}

		/// <summary>
		/// Pins every record array and collects its address and length, then delegates to the
		/// pointer overload. A null element throws ArgumentException. A null params array packs
		/// zero records.
		/// </summary>
		public static byte[] Pack(params byte[][] records)
		{
			if (records == null) records = new byte[0][];
			int length = records.Length;
			System.Runtime.InteropServices.GCHandle[] h = new System.Runtime.InteropServices.GCHandle[length];
			IntPtr[] pRecords = new IntPtr[length];
			int[] recordSizes = new int[length];
			for (int i = 0; i != length; i++)
			{
				if (records[i] == null) throw new ArgumentException();
				h[i] = System.Runtime.InteropServices.GCHandle.Alloc(records[i], System.Runtime.InteropServices.GCHandleType.Pinned);
				pRecords[i] = h[i].AddrOfPinnedObject();
				recordSizes[i] = records[i].Length;
			}
			try
			{
				return Pack(pRecords, recordSizes);
			}
			finally
			{
				// Every pin taken in the loop above is released after packing, whether it
				// succeeded or threw.
				for (int i = 0; i != length; i++)
				{
					h[i].Free();
				}
			}
		}

		/// <summary>
		/// The native call reports the record count only on return, so the pointer and size arrays
		/// are preallocated at MaxRecordCount, which is 255. Only the first length entries are
		/// copied out; for a buffer holding 3 records, both returned arrays have length 3.
		/// </summary>
		public static int Unpack(IntPtr buffer, int bufferSize, out byte majorVersion, out byte minorVersion, out uint size,
			out byte headerSize, out IntPtr[] records, out int[] recordSizes)
		{
			UIntPtr ubufferSize = new UIntPtr((uint)bufferSize);
			int length;
			IntPtr[] arRecords = new IntPtr[MaxRecordCount];
			UIntPtr[] arRecordSizes = new UIntPtr[MaxRecordCount];
			NResult.Check(NLTemplateUnpack(buffer, ubufferSize, out majorVersion, out minorVersion, out size, out headerSize, out length,
				arRecords, arRecordSizes));

			records = new IntPtr[length];
			recordSizes = new int[length];
			for (int i = 0; i != length; i++)
			{
				records[i] = arRecords[i];
				recordSizes[i] = (int)(uint)arRecordSizes[i];
			}
			return length;
		}

		/// <summary>
		/// Copies each record into its own managed array of the reported size with Marshal.Copy, so
		/// the byte arrays returned do not depend on unmanaged memory.
		/// </summary>
		public static void Unpack(IntPtr buffer, int bufferSize, out byte majorVersion, out byte minorVersion, out uint size,
			out byte headerSize, out byte[][] records)
		{
			IntPtr[] pRecords;
			int[] recordSizes;
			int count = Unpack(buffer, bufferSize, out majorVersion, out minorVersion, out size, out headerSize, out pRecords, out recordSizes);
			records = new byte[count][];
			for (int i = 0; i != count; i++)
			{
				records[i] = new byte[recordSizes[i]];
				System.Runtime.InteropServices.Marshal.Copy(pRecords[i], records[i], 0, recordSizes[i]);
			}
		}

		/// <summary>
		/// Pins the array for the duration of the pointer-based Unpack and unpins it before
		/// returning.
		/// </summary>
		public static int Unpack(byte[] buffer, out byte majorVersion, out byte minorVersion, out uint size,
			out byte headerSize, out IntPtr[] records, out int[] recordSizes)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");

			System.Runtime.InteropServices.GCHandle h = System.Runtime.InteropServices.GCHandle.Alloc(buffer, System.Runtime.InteropServices.GCHandleType.Pinned);
			try
			{
				return Unpack(h.AddrOfPinnedObject(), buffer.Length, out majorVersion, out minorVersion, out size, out headerSize, out records, out recordSizes);
			}
			finally
			{
				h.Free();
			}
		}

		/// <summary>
		/// The inner Unpack copies the record bytes before it returns, so the copying happens while
		/// the buffer is still pinned.
		/// </summary>
		public static void Unpack(byte[] buffer, out byte majorVersion, out byte minorVersion, out uint size,
			out byte headerSize, out byte[][] records)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");

			System.Runtime.InteropServices.GCHandle h = System.Runtime.InteropServices.GCHandle.Alloc(buffer, System.Runtime.InteropServices.GCHandleType.Pinned);
			try
			{
				Unpack(h.AddrOfPinnedObject(), buffer.Length, out majorVersion, out minorVersion, out size, out headerSize, out records);
			}
			finally
			{
				h.Free();
			}
		}

		/// <summary>
		/// Passes the buffer to native validation without creating a template; a non-zero status
		/// surfaces through NResult.Check.
		/// </summary>
		public static void Check(IntPtr buffer, int bufferSize)
		{
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			NResult.Check(NLTemplateCheck(buffer, new UIntPtr((uint)bufferSize)));
		}

		/// <summary>
		/// Pins the array only while the pointer overload validates it.
		/// </summary>
		public static void Check(byte[] buffer)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");

			System.Runtime.InteropServices.GCHandle h = System.Runtime.InteropServices.GCHandle.Alloc(buffer, System.Runtime.InteropServices.GCHandleType.Pinned);
			try
			{
				Check(h.AddrOfPinnedObject(), buffer.Length);
			}
			finally
			{
				h.Free();
			}
		}

		/// <summary>
		/// Reads the record count straight from a serialized buffer, without creating a template.
		/// </summary>
		public static int GetRecordCount(IntPtr buffer, int bufferSize)
		{
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			int recordCount;
			NResult.Check(NLTemplateGetRecordCountMem(buffer, new UIntPtr((uint)bufferSize), out recordCount));
			return recordCount;
		}

		/// <summary>
		/// Pins the array only for the count query.
		/// </summary>
		public static int GetRecordCount(byte[] buffer)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");

			System.Runtime.InteropServices.GCHandle h = System.Runtime.InteropServices.GCHandle.Alloc(buffer, System.Runtime.InteropServices.GCHandleType.Pinned);
			try
			{
				return GetRecordCount(h.AddrOfPinnedObject(), buffer.Length);
			}
			finally
			{
				h.Free();
			}
		}
		#endregion

		#region Public static methods

		/// <summary>
		/// Gets object from native handler.
		/// </summary>
		/// <param name="handle">Native handle that represents this object.</param>
		/// <returns>Object from native handler.</returns>
		public static NLTemplate FromHandle(IntPtr handle)
		{
			// Passes ownsHandle true, so the resulting wrapper is told it owns the handle.
			return FromHandle(handle, true);
		}

		/// <summary>
		/// Gets object from native handler.
		/// </summary>
		/// <param name="handle">Native handle that represents this object.</param>
		/// <param name="ownsHandle">Specifies if managed object should own the handle.</param>
		/// <returns>Object from native handler.</returns>
		public static NLTemplate FromHandle(IntPtr handle, bool ownsHandle)
		{
			// Each call builds a new wrapper, which also reads the native records into its own
			// RecordCollection.
			return new NLTemplate(handle, ownsHandle);
		}

		#endregion

		#region Protected constructors

		/// <summary>
		/// Every construction path ends here. The handle must already be valid, because the
		/// RecordCollection constructor queries the native records immediately.
		/// </summary>
		protected NLTemplate(IntPtr handle, bool ownsHandle)
			: base(handle, ownsHandle)
		{
			records = new RecordCollection(this);
		}

		#endregion Protected constructors

		#region Constructors

		/// <summary>
		/// Constructor. Creates empty template, which can be used as a container for records.
		/// </summary>
		public NLTemplate()
			: this(Create(), true)
		{
		}

		/// <summary>
		/// Constructor. Creates template from memory buffer.
		/// </summary>
		/// <param name="buffer">Memory buffer.</param>
		/// <param name="bufferLength">Length of buffer.</param>
		public NLTemplate(IntPtr buffer, int bufferLength)
			: this(Create(buffer, bufferLength, 0), true)
		{
		}

		/// <summary>
		/// Constructor. Creates template from memory buffer.
		/// </summary>
		/// <param name="buffer">Memory buffer.</param>
		/// <param name="bufferLength">Length of buffer.</param>
		/// <param name="flags">Bitwise-OR of flags that influence the result.</param>
		public NLTemplate(IntPtr buffer, int bufferLength, uint flags)
			: this(Create(buffer, bufferLength, flags), true)
		{
		}
		/// <summary>
		/// Constructor. Creates template from memory buffer.
		/// </summary>
		/// <param name="buffer">Memory buffer.</param>
		/// <param name="bufferLength">Length of buffer.</param>
		/// <param name="info">When returns, template info.</param>
		public NLTemplate(IntPtr buffer, int bufferLength, out NLTemplateInfo info)
			: this(buffer, bufferLength, 0, out info)
		{
		}

		/// <summary>
		/// Constructor. Creates template from memory buffer.
		/// </summary>
		/// <param name="buffer">Memory buffer.</param>
		/// <param name="bufferLength">Length of buffer.</param>
		/// <param name="flags">Bitwise-OR of flags that influence the result.</param>
		/// <param name="info">When returns, template info.</param>
		public NLTemplate(IntPtr buffer, int bufferLength, uint flags, out NLTemplateInfo info)
			: this(Create(buffer, bufferLength, flags, out info), true)
		{
		}

		/// <summary>
		/// Constructor. Creates template from memory buffer.
		/// </summary>
		/// <param name="buffer">Memory buffer.</param>
		public NLTemplate(byte[] buffer)
			: this(Create(buffer, 0), true)
		{
		}
		/// <summary>
		/// Constructor. Creates template from memory buffer.
		/// </summary>
		/// <param name="buffer">Memory buffer.</param>
		/// <param name="flags">Bitwise-OR of flags that influence the result.</param>
		public NLTemplate(byte[] buffer, uint flags)
			: this(Create(buffer, flags), true)
		{
		}

		/// <summary>
		/// Constructor. Creates template from memory buffer.
		/// </summary>
		/// <param name="buffer">Memory buffer.</param>
		/// <param name="info">When returns, template info.</param>
		public NLTemplate(byte[] buffer, out NLTemplateInfo info)
			: this(buffer, 0, out info)
		{
		}

		/// <summary>
		/// Constructor. Creates template from memory buffer.
		/// </summary>
		/// <param name="buffer">Memory buffer.</param>
		/// <param name="flags">Bitwise-OR of flags that influence the result.</param>
		/// <param name="info">When returns, template info.</param>
		public NLTemplate(byte[] buffer, uint flags, out NLTemplateInfo info)
			: this(Create(buffer, flags, out info), true)
		{
		}

		#endregion // Constructors

		#region Public methods

		/// <summary>
		/// Returns the serialized size for these flags; Save(uint) relies on passing the same flags
		/// to both calls.
		/// </summary>
		public int GetSize(uint flags)
		{
			UIntPtr size;
			NResult.Check(NLTemplateGetSize(Handle, flags, out size));
			GC.KeepAlive(this);
			return (int)(uint)size;
		}

		public int GetSize()
		{
			return GetSize(0);
		}

		/// <summary>
		/// Negative sizes are rejected before the cast to uint. The return value is the byte count
		/// reported by native code.
		/// </summary>
		public int Save(IntPtr buffer, int bufferSize, uint flags)
		{
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			UIntPtr size;
			NResult.Check(NLTemplateSaveToMemory(Handle, buffer, new UIntPtr((uint)bufferSize), flags, out size));
			GC.KeepAlive(this);
			return (int)(uint)size;
		}

		public int Save(byte[] buffer, uint flags)
		{
			// A null array is forwarded as a zero pointer with zero size instead of throwing.
			if (buffer == null) return Save(IntPtr.Zero, 0, flags);

			System.Runtime.InteropServices.GCHandle h = System.Runtime.InteropServices.GCHandle.Alloc(buffer, System.Runtime.InteropServices.GCHandleType.Pinned);
			try
			{
				return Save(h.AddrOfPinnedObject(), buffer.Length, flags);
			}
			finally
			{
				h.Free();
			}
		}

		/// <summary>
		/// Sizes first, then allocates exactly that many bytes and saves into them. For example, if
		/// GetSize returns 512, a 512-byte array is filled, and Save must also report 512 or an
		/// exception is thrown.
		/// </summary>
		public byte[] Save(uint flags)
		{
			int length = GetSize(flags);
			byte[] buffer = new byte[length];
			if (Save(buffer, flags) != length) throw new Exception("Packed and calculated size of NLTemplate do not match");
			return buffer;
		}

		public int Save(IntPtr buffer, int bufferSize)
		{
			return Save(buffer, bufferSize, 0);
		}

		public int Save(byte[] buffer)
		{
			return Save(buffer, 0);
		}

		public byte[] Save()
		{
			return Save(0);
		}
		#endregion // Public methods

		#region Public properties

		public RecordCollection Records
		{
			get
			{
				// Check() runs before the collection is handed out.
				Check();
				return records;
			}
		}

		#endregion // Public properties

		#region Overrides

		/// <summary>
		/// Called by the base class with the template handle; record wrappers never free their own
		/// handles, since they were created with ownsHandle false.
		/// </summary>
		protected override void FreeHandle(IntPtr handle)
		{
			NLTemplateFree(handle);
		}

		/// <summary>
		/// Record wrappers are managed objects, so they are released only when disposing is true,
		/// not from the finalizer path. The field is set to null on both paths. base.Dispose runs
		/// last, so the wrappers are let go before the template handle is freed.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				records.Dispose();
			}
			records = null;
			base.Dispose(disposing);
		}

		#region ICloneable Members

		/// <summary>
		/// Returns deep copy of template.
		/// </summary>
		/// <returns>Duplicated template.</returns>
		public object Clone()
		{
			// Native code makes the copy and the new wrapper owns the cloned handle. Its
			// constructor builds a separate RecordCollection, so no record wrappers are shared
			// with this template.
			IntPtr handle;
			NResult.Check(NLTemplateClone(Handle, out handle));
			GC.KeepAlive(this);
			return new NLTemplate(handle, true);
		}

		#endregion // ICloneable Members

		#endregion // Overrides
	}
	#endregion // NLTemplate
}
