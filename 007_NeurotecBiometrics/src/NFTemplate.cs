using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace Neurotec.Biometrics
{
	public class NFTemplate : NObject, ICloneable
	{
		public const int MaxRecordCount = 255;
		public const uint FlagProcessFirstRecordOnly = 256u;

		private RecordCollection records;

		#region External
#pragma warning disable 1591 // Missing XML comment for publicly visible type or member

		[DllImport("NTemplate.dll", EntryPoint = "NFTemplateCalculateSize")]
		private static extern int NFTemplateCalculateSize(int recordCount, [In] UIntPtr[] arRecordSizes, out UIntPtr size);

		[DllImport("NTemplate.dll", EntryPoint = "NFTemplatePack")]
		private static extern int NFTemplatePack(int recordCount, [In] IntPtr[] arRecords, [In] UIntPtr[] arRecordSizes, IntPtr buffer, UIntPtr bufferSize, out UIntPtr size);

		[DllImport("NTemplate.dll", EntryPoint = "NFTemplateUnpack")]
		private static extern int NFTemplateUnpack(IntPtr buffer, UIntPtr bufferSize, out byte majorVersion, out byte minorVersion, out uint size, out byte headerSize, out int recordCount, [Out] IntPtr[] arRecords, [Out] UIntPtr[] arRecordSizes);

		[DllImport("NTemplate.dll", EntryPoint = "NFTemplateCheck")]
		private static extern int NFTemplateCheck(IntPtr buffer, UIntPtr bufferSize);

		[DllImport("NTemplate.dll", EntryPoint = "NFTemplateGetRecordCountMem")]
		private static extern int NFTemplateGetRecordCountMem(IntPtr buffer, UIntPtr bufferSize, out int value);

		[DllImport("NTemplate.dll", EntryPoint = "NFTemplateCreate")]
		private static extern int NFTemplateCreate(out IntPtr hFTemplate);

		[DllImport("NTemplate.dll", EntryPoint = "NFTemplateCreateFromMemory")]
		private static extern int NFTemplateCreateFromMemory(IntPtr buffer, UIntPtr bufferSize, uint flags, [Out, MarshalAs(UnmanagedType.LPStruct)] NFTemplateInfo.InfoData info, out IntPtr hFTemplate);

		[DllImport("NTemplate.dll", EntryPoint = "NFTemplateFree")]
		private static extern void NFTemplateFree(IntPtr hFTemplate);

		[DllImport("NTemplate.dll", EntryPoint = "NFTemplateClone")]
		private static extern int NFTemplateClone(IntPtr hTemplate, out IntPtr hClonedTemplate);

		[DllImport("NTemplate.dll", EntryPoint = "NFTemplateGetSize")]
		private static extern int NFTemplateGetSize(IntPtr hFTemplate, uint flags, out UIntPtr size);

		[DllImport("NTemplate.dll", EntryPoint = "NFTemplateSaveToMemory")]
		private static extern int NFTemplateSaveToMemory(IntPtr hFTemplate, IntPtr buffer, UIntPtr bufferSize, uint flags, out UIntPtr size);

#pragma warning restore 1591 // Missing XML comment for publicly visible type or member
		#endregion

		private static IntPtr Create()
		{
			IntPtr hTemplate;
			NResult.Check(NFTemplateCreate(out hTemplate));
			return hTemplate;
		}

		private static IntPtr Create(IntPtr buffer, int bufferSize, uint flags, out NFTemplateInfo info)
		{
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			NFTemplateInfo.InfoData data = new NFTemplateInfo.InfoData();
			IntPtr hTemplate;
			// The native call fills data, which is wrapped as NFTemplateInfo only after the result
			// check succeeds.
			NResult.Check(NFTemplateCreateFromMemory(buffer, new UIntPtr((uint)bufferSize), flags, data, out hTemplate));
			info = new NFTemplateInfo(data, true);
			return hTemplate;
		}

		private static IntPtr Create(byte[] buffer, uint flags, out NFTemplateInfo info)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");
			// The array is pinned only for the duration of the native call; the handle is freed in
			// finally even if creation throws.
			GCHandle pinnedBuffer = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return Create(pinnedBuffer.AddrOfPinnedObject(), buffer.Length, flags, out info);
			}
			finally
			{
				pinnedBuffer.Free();
			}
		}

		private static IntPtr Create(IntPtr buffer, int bufferSize, uint flags)
		{
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			IntPtr hTemplate;
			// Passing null for info tells the native side not to report template information.
			NResult.Check(NFTemplateCreateFromMemory(buffer, new UIntPtr((uint)bufferSize), flags, null, out hTemplate));
			return hTemplate;
		}

		private static IntPtr Create(byte[] buffer, uint flags)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");
			GCHandle pinnedBuffer = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return Create(pinnedBuffer.AddrOfPinnedObject(), buffer.Length, flags);
			}
			finally
			{
				pinnedBuffer.Free();
			}
		}

		/// <summary>
		/// Calculates size of record list.
		/// </summary>
		/// <param name="recordSizes">An array containging sizes for each record.</param>
		/// <returns>The size of record list.</returns>
		public static int CalculateSize(int[] recordSizes)
		{
			if (recordSizes == null) throw new ArgumentNullException("recordSizes");
			int recordCount = recordSizes.Length;
			UIntPtr[] arRecordSizes = new UIntPtr[recordCount];
			for (int i = 0; i != recordCount; i++)
			{
				// Sizes are widened to UIntPtr for the native call, so negative values are
				// rejected first instead of wrapping to huge unsigned sizes.
				if (recordSizes[i] < 0) throw new ArgumentException("One of recordSizes is less than zero", "recordSizes");
				arRecordSizes[i] = new UIntPtr((uint)recordSizes[i]);
			}
			UIntPtr size;
			NResult.Check(NFTemplateCalculateSize(recordCount, arRecordSizes, out size));
			return (int)size.ToUInt32();
		}

		/// <summary>
		/// Packs records to memory.
		/// </summary>
		/// <param name="records">An array of pointers to records.</param>
		/// <param name="recordSizes">An array of sizes for each record.</param>
		/// <returns>A template packed array of bytes.</returns>
		public static byte[] Pack(IntPtr[] records, int[] recordSizes)
		{
			// Null inputs are treated as empty arrays, so packing nothing yields a template
			// holding zero records.
			if (records == null) records = new IntPtr[0];
			if (recordSizes == null) recordSizes = new int[0];
			int recordCount = records.Length;
			// Each record pointer needs exactly one size, so the two arrays must have equal
			// length.
			if (recordCount != recordSizes.Length) throw new ArgumentException("records and recordSizes lengths do not match");
			UIntPtr[] arRecordSizes = new UIntPtr[recordCount];
			for (int i = 0; i != recordCount; i++)
			{
				if (recordSizes[i] < 0) throw new ArgumentException("One of recordSizes is less than zero", "recordSizes");
				arRecordSizes[i] = new UIntPtr((uint)recordSizes[i]);
			}
			UIntPtr size;
			NResult.Check(NFTemplateCalculateSize(recordCount, arRecordSizes, out size));
			// The buffer is sized from NFTemplateCalculateSize, and the packed size must match it
			// exactly; otherwise an exception is thrown.
			byte[] buffer = new byte[(int)size.ToUInt32()];
			GCHandle pinnedBuffer = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				UIntPtr packedSize;
				NResult.Check(NFTemplatePack(recordCount, records, arRecordSizes, pinnedBuffer.AddrOfPinnedObject(), size, out packedSize));
				// A mismatch means the calculated layout and the written layout disagree, so the
				// buffer is not returned.
				if (size != packedSize) throw new Exception("Packed and calculated size of NFTemplate do not match");
			}
			finally
			{
				pinnedBuffer.Free();
			}
			return buffer;
		}

		/// <summary>
		/// Packs records to memory.
		/// </summary>
		/// <param name="records">Array of array of bytes, where bytes are record data.</param>
		/// <returns>A template packed array of bytes.</returns>
		public static byte[] Pack(params byte[][] records)
		{
			if (records == null) records = new byte[0][];
			int recordCount = records.Length;
			// Every record array is pinned before packing and unpinned in the finally block, so
			// the raw pointers passed to Pack stay fixed for the whole native call.
			GCHandle[] pinnedRecords = new GCHandle[recordCount];
			IntPtr[] arPinnedRecords = new IntPtr[recordCount];
			int[] arRecordSizes = new int[recordCount];
			for (int i = 0; i != recordCount; i++)
			{
				// A null record is rejected while pinning; handles pinned for earlier records are
				// not freed on this path.
				if (records[i] == null) throw new ArgumentException();
				pinnedRecords[i] = GCHandle.Alloc(records[i], GCHandleType.Pinned);
				arPinnedRecords[i] = pinnedRecords[i].AddrOfPinnedObject();
				arRecordSizes[i] = records[i].Length;
			}
			try
			{
				return Pack(arPinnedRecords, arRecordSizes);
			}
			finally
			{
				for (int i = 0; i != recordCount; i++)
				{
					pinnedRecords[i].Free();
				}
			}
		}

		/// <summary>
		/// Unpacks records from template.
		/// </summary>
		/// <param name="buffer">A pointer to packed memory.</param>
		/// <param name="bufferSize">Buffer size.</param>
		/// <param name="majorVersion">A major version of unpacked template.</param>
		/// <param name="minorVersion">A minor version of unpacked template.</param>
		/// <param name="size">Size of unpacked template.</param>
		/// <param name="headerSize">Header size of unpacked template.</param>
		/// <param name="records">On success contains array of unpacked records pointers.</param>
		/// <param name="recordSizes">On success contains array of unpacked records sizes.</param>
		/// <returns>Number of unpacked records.</returns>
		public static int Unpack(IntPtr buffer, int bufferSize, out byte majorVersion, out byte minorVersion, out uint size, out byte headerSize, out IntPtr[] records, out int[] recordSizes)
		{
			// bufferSize is cast without a range check, so a negative value becomes a large
			// unsigned size, unlike the other overloads.
			UIntPtr cbBufferSize = new UIntPtr((uint)bufferSize);
			int recordCount;
			// Native unpack writes into caller-supplied arrays, so both are sized to
			// MaxRecordCount (255) up front; only the first recordCount entries are copied out.
			IntPtr[] tmpRecords = new IntPtr[MaxRecordCount];
			UIntPtr[] tmpRecordSizes = new UIntPtr[MaxRecordCount];
			NResult.Check(NFTemplateUnpack(buffer, cbBufferSize, out majorVersion, out minorVersion, out size, out headerSize, out recordCount, tmpRecords, tmpRecordSizes));
			// Record pointers point into the caller's buffer, not into copies, so they stay usable
			// only while that buffer stays alive and, for a managed array, pinned.
			records = new IntPtr[recordCount];
			recordSizes = new int[recordCount];
			for (int i = 0; i != recordCount; i++)
			{
				records[i] = tmpRecords[i];
				recordSizes[i] = (int)tmpRecordSizes[i].ToUInt32();
			}
			return recordCount;
		}

		/// <summary>
		/// Unpacks records from template.
		/// </summary>
		/// <param name="buffer">A pointer to packed memory.</param>
		/// <param name="bufferSize">Buffer size.</param>
		/// <param name="majorVersion">A major version of unpacked template.</param>
		/// <param name="minorVersion">A minor version of unpacked template.</param>
		/// <param name="size">Size of unpacked template.</param>
		/// <param name="headerSize">Header size of unpacked template.</param>
		/// <param name="records">On success contains array of copied in separated managed arrays unpacked records.</param>
		public static void Unpack(IntPtr buffer, int bufferSize, out byte majorVersion, out byte minorVersion, out uint size, out byte headerSize, out byte[][] records)
		{
			IntPtr[] recordPtrs;
			int[] recordSizes;
			// This overload copies each record into its own managed array, so the results stay
			// valid after the source buffer is released.
			int recordCount = NFTemplate.Unpack(buffer, bufferSize, out majorVersion, out minorVersion, out size, out headerSize, out recordPtrs, out recordSizes);
			records = new byte[recordCount][];
			for (int i = 0; i != recordCount; i++)
			{
				records[i] = new byte[recordSizes[i]];
				Marshal.Copy(recordPtrs[i], records[i], 0, recordSizes[i]);
			}
		}

		/// <summary>
		/// Unpacks records from template.
		/// </summary>
		/// <param name="buffer">A packed array of bytes.</param>
		/// <param name="majorVersion">A major version of unpacked template.</param>
		/// <param name="minorVersion">A minor version of unpacked template.</param>
		/// <param name="size">Size of unpacked template.</param>
		/// <param name="headerSize">Header size of unpacked template.</param>
		/// <param name="records">On success contains array of unpacked records pointers.</param>
		/// <param name="recordSizes">On success contains array of unpacked records sizes.</param>
		/// <returns>Number of unpacked records.</returns>
		public static int Unpack(byte[] buffer, out byte majorVersion, out byte minorVersion, out uint size, out byte headerSize, out IntPtr[] records, out int[] recordSizes)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");
			GCHandle pinnedBuffer = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return NFTemplate.Unpack(pinnedBuffer.AddrOfPinnedObject(), buffer.Length, out majorVersion, out minorVersion, out size, out headerSize, out records, out recordSizes);
			}
			finally
			{
				pinnedBuffer.Free();
			}
		}

		/// <summary>
		/// Unpacks records from template.
		/// </summary>
		/// <param name="buffer">A pointer to packed memory.</param>
		/// <param name="majorVersion">A major version of unpacked template.</param>
		/// <param name="minorVersion">A minor version of unpacked template.</param>
		/// <param name="size">Size of unpacked template.</param>
		/// <param name="headerSize">Header size of unpacked template.</param>
		/// <param name="records">On success contains array of copied in separated managed arrays unpacked records.</param>
		public static void Unpack(byte[] buffer, out byte majorVersion, out byte minorVersion, out uint size, out byte headerSize, out byte[][] records)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");
			GCHandle pinnedBuffer = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				NFTemplate.Unpack(pinnedBuffer.AddrOfPinnedObject(), buffer.Length, out majorVersion, out minorVersion, out size, out headerSize, out records);
			}
			finally
			{
				pinnedBuffer.Free();
			}
		}

		/// <summary>
		/// Check validity of packed template.
		/// </summary>
		/// <param name="buffer">A pointer to packed memory.</param>
		/// <param name="bufferSize">Buffer size.</param>
		public static void Check(IntPtr buffer, int bufferSize)
		{
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			NResult.Check(NFTemplateCheck(buffer, new UIntPtr((uint)bufferSize)));
		}

		/// <summary>
		/// Check validity of packed template.
		/// </summary>
		/// <param name="buffer">A packed array of bytes.</param>
		public static void Check(byte[] buffer)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");
			GCHandle pinnedBuffer = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				Check(pinnedBuffer.AddrOfPinnedObject(), buffer.Length);
			}
			finally
			{
				pinnedBuffer.Free();
			}
		}

		/// <summary>
		/// Gets subtemplates count.
		/// </summary>
		/// <param name="buffer">A pointer to packed memory.</param>
		/// <param name="bufferSize">Buffer size.</param>
		/// <returns>Subtemplates count.</returns>
		public static int GetRecordCount(IntPtr buffer, int bufferSize)
		{
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			int value;
			NResult.Check(NFTemplateGetRecordCountMem(buffer, new UIntPtr((uint)bufferSize), out value));
			return value;
		}

		/// <summary>
		/// Gets subtemplates count.
		/// </summary>
		/// <param name="buffer">A packed array of bytes.</param>
		/// <returns>Subtemplates count.</returns>
		public static int GetRecordCount(byte[] buffer)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");
			GCHandle pinnedBuffer = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return GetRecordCount(pinnedBuffer.AddrOfPinnedObject(), buffer.Length);
			}
			finally
			{
				pinnedBuffer.Free();
			}
		}

		/// <summary>
		/// Creates NFTemplate object from existing native NFTemplate.
		/// <para>Existing native NFTemplate must 'live' longer that generated NFTemplate object, native NFTemplate will not be freed on NFTemplate object disposal.</para>
		/// </summary>
		/// <param name="handle">An existing unmanaged NFTemplate please note that it must 'live' longer that generated NFTemplate object, NFTemplate will not be freed on NFTemplate object disposal.</param>
		/// <returns>An NFTemplate object.</returns>
		public static NFTemplate FromHandle(IntPtr handle)
		{
			// Defaults to ownsHandle = false, so the native template is not freed when this object
			// is disposed, as the summary says.
			return FromHandle(handle, false);
		}

		/// <summary>
		/// Creates NFTemplate object from existing native NFTemplate.
		/// </summary>
		/// <param name="handle">An existing unmanaged NFTemplate please note that if <paramref name="ownsHandle"/> is set to <see langword="false"/>, native NFTemplate must 'live' longer that generated NFTemplate object, native NFTemplate will not be freed on NFTemplate object disposal.</param>
		/// <param name="ownsHandle"><see langword="true"/> if it will own passed <paramref name="handle"/>; otherwise <see langword="false"/>.</param>
		/// <returns>An NFTemplate object.</returns>
		public static NFTemplate FromHandle(IntPtr handle, bool ownsHandle)
		{
			return new NFTemplate(handle, ownsHandle);
		}

		protected NFTemplate(IntPtr handle, bool ownsHandle)
			: base(handle, ownsHandle)
		{
			// The record collection is built from the native template right away, so every
			// constructor reflects the records that already exist.
			records = new RecordCollection(this);
		}

		/// <summary>
		/// Creates a new instance of <see cref="NFTemplate"/>.
		/// </summary>
		public NFTemplate()
			: this(Create(), true)
		{
		}

		/// <summary>
		/// Creates a new NFTemplate object from memory.
		/// </summary>
		/// <param name="buffer">An array of bytes containing the packed NFTemplate.</param>
		/// <param name="bufferLength">The length of the buffer.</param>
		public NFTemplate(IntPtr buffer, int bufferLength)
			: this(Create(buffer, bufferLength, 0u), true)
		{
		}

		/// <summary>
		/// Creates a new NFTemplate object from memory.
		/// </summary>
		/// <param name="buffer">An array of bytes containing the packed NFTemplate.</param>
		/// <param name="bufferLength">The length of the buffer.</param>
		/// <param name="flags">Bitwise-OR combination of NFTemplate flags.</param>
		public NFTemplate(IntPtr buffer, int bufferLength, uint flags)
			: this(Create(buffer, bufferLength, flags), true)
		{
		}

		/// <summary>
		/// Creates a new NFTemplate object from memory.
		/// </summary>
		/// <param name="buffer">An array of bytes containing the packed NFTemplate.</param>
		/// <param name="bufferLength">The length of the buffer.</param>
		/// <param name="info">On success contains template information.</param>
		public NFTemplate(IntPtr buffer, int bufferLength, out NFTemplateInfo info)
			: this(buffer, bufferLength, 0u, out info)
		{
		}

		/// <summary>
		/// Creates a new NFTemplate object from memory.
		/// </summary>
		/// <param name="buffer">An array of bytes containing the packed NFTemplate.</param>
		/// <param name="bufferLength">The length of the buffer.</param>
		/// <param name="flags">Bitwise-OR combination of NFTemplate flags.</param>
		/// <param name="info">On success contains template information.</param>
		public NFTemplate(IntPtr buffer, int bufferLength, uint flags, out NFTemplateInfo info)
			: this(Create(buffer, bufferLength, flags, out info), true)
		{
		}

		/// <summary>
		/// Creates a new NFTemplate object from memory.
		/// </summary>
		/// <param name="buffer">An array of bytes containing the packed NFTemplate.</param>
		public NFTemplate(byte[] buffer)
			: this(Create(buffer, 0u), true)
		{
		}

		/// <summary>
		/// Creates a new NFTemplate object from memory.
		/// </summary>
		/// <param name="buffer">An array of bytes containing the packed NFTemplate.</param>
		/// <param name="flags">Bitwise-OR combination of NFTemplate flags.</param>
		public NFTemplate(byte[] buffer, uint flags)
			: this(Create(buffer, flags), true)
		{
		}

		/// <summary>
		/// Creates a new NFTemplate object from memory.
		/// </summary>
		/// <param name="buffer">An array of bytes containing the packed NFTemplate.</param>
		/// <param name="info">On success contains template information.</param>
		public NFTemplate(byte[] buffer, out NFTemplateInfo info)
			: this(buffer, 0u, out info)
		{
		}

		/// <summary>
		/// Creates a new NFTemplate object from memory.
		/// </summary>
		/// <param name="buffer">An array of bytes containing the packed NFTemplate.</param>
		/// <param name="flags">Bitwise-OR combination of NFTemplate flags.</param>
		/// <param name="info">On success contains template information.</param>
		public NFTemplate(byte[] buffer, uint flags, out NFTemplateInfo info)
			: this(Create(buffer, flags, out info), true)
		{
		}
        
		/// <summary>
		/// Gets the size of packed NFTemplate.
		/// </summary>
		/// <param name="flags">Bitwise-OR combination of NFTemplate flags.</param>
		/// <returns>The size of packed NFTemplate.</returns>
		public int GetSize(uint flags)
		{
			UIntPtr size;
			NResult.Check(NFTemplateGetSize(Handle, flags, out size));
			// Keeps this object alive until the native call returns, so the finalizer cannot free
			// Handle while it is in use.
			GC.KeepAlive(this);
			return (int)size.ToUInt32();
		}

		/// <summary>
		/// Gets the size of packed NFTemplate.
		/// </summary>
		/// <returns>The size of packed NFTemplate.</returns>
		public int GetSize()
		{
			return GetSize(0u);
		}

		/// <summary>
		/// Packs the NFTemplate.
		/// </summary>
		/// <param name="buffer">Allocated memory for packed NFTemplate.</param>
		/// <param name="bufferSize">Size of the memory allocated.</param>
		/// <param name="flags">Bitwise-OR combination of NFTemplate flags.</param>
		/// <returns>Packed bytes count.</returns>
		public int Save(IntPtr buffer, int bufferSize, uint flags)
		{
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			UIntPtr size;
			NResult.Check(NFTemplateSaveToMemory(Handle, buffer, new UIntPtr((uint)bufferSize), flags, out size));
			GC.KeepAlive(this);
			return (int)size.ToUInt32();
		}

		/// <summary>
		/// Packs the NFTemplate.
		/// </summary>
		/// <param name="buffer">Allocated buffer for packed NFTemplate.</param>
		/// <param name="flags">Bitwise-OR combination of NFTemplate flags.</param>
		/// <returns>Packed bytes count.</returns>
		public int Save(byte[] buffer, uint flags)
		{
			// A null buffer is passed as a zero-length pointer and relies on the native save to
			// report the size it needs.
			if (buffer == null)
			{
				return Save(IntPtr.Zero, 0, flags);
			}
			GCHandle pinnedBuffer = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return Save(pinnedBuffer.AddrOfPinnedObject(), buffer.Length, flags);
			}
			finally
			{
				pinnedBuffer.Free();
			}
		}

		/// <summary>
		/// Packs the NFTemplate.
		/// </summary>
		/// <param name="flags">Bitwise-OR combination of NFTemplate flags.</param>
		/// <returns>Packed NFTemplate.</returns>
		public byte[] Save(uint flags)
		{
			// The buffer is sized by GetSize with the same flags, so size and content agree; a
			// differing write count raises an exception.
			int size = GetSize(flags);
			byte[] buffer = new byte[size];
			if (Save(buffer, flags) != size) throw new Exception("Packed and calculated size of NFTemplate do not match");
			return buffer;
		}

		/// <summary>
		/// Packs the NFTemplate.
		/// </summary>
		/// <param name="buffer">Allocated memory for packed NFTemplate.</param>
		/// <param name="bufferSize">Size of the memory allocated.</param>
		/// <returns>Packed bytes count.</returns>
		public int Save(IntPtr buffer, int bufferSize)
		{
			return Save(buffer, bufferSize, 0u);
		}

		/// <summary>
		/// Packs the NFTemplate.
		/// </summary>
		/// <param name="buffer">Allocated buffer for packed NFTemplate.</param>
		/// <returns>Packed bytes count.</returns>
		public int Save(byte[] buffer)
		{
			return Save(buffer, 0u);
		}

		/// <summary>
		/// Packs the NFTemplate.
		/// </summary>
		/// <returns>Packed NFTemplate.</returns>
		public byte[] Save()
		{
			return Save(0u);
		}

		/// <summary>
		/// Gets record collection.
		/// </summary>
		public RecordCollection Records
		{
			get
			{
				// Check is called before returning records, so access through a disposed template
				// fails instead of handing out stale record wrappers.
				Check();
				return records;
			}
		}

		protected override void FreeHandle(IntPtr handle)
		{
			NFTemplateFree(handle);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// Record wrappers are managed objects and are only touched when disposing; on the
				// finalizer path they may already be collected.
				records.Dispose();
			}
			// Cleared on both paths, so the collection is not reached after disposal.
			records = null;
			base.Dispose(disposing);
		}

		#region ICloneable Members

		/// <summary>
		/// Returns a copy of this NFTemplate. This copy will not be linked to the original template.
		/// </summary>
		/// <returns>A copy of this NFTemplate.</returns>
		public object Clone()
		{
			IntPtr hClone;
			NResult.Check(NFTemplateClone(Handle, out hClone));
			GC.KeepAlive(this);
			// The clone gets its own native handle and owns it, so disposing either template does
			// not affect the other.
			return new NFTemplate(hClone, true);
		}

		#endregion

		#region Nested classes

		/// <summary>
		/// Wraps a record handle owned by the native template; it never frees that handle itself
		/// (ownsHandle is false).
		/// </summary>
		private sealed class Record : NFRecord
		{
			internal NFTemplate owner;

			public Record(IntPtr handle, NFTemplate owner)
				: base(handle, false)
			{
				this.owner = owner;
			}

			protected override bool IsOwned
			{
				// A record counts as owned while linked to a template; removal clears owner so the
				// wrapper is marked detached before disposal.
				get { return owner != null; }
			}
		}

		[Serializable]
		public sealed class RecordCollection : CollectionBase
		{
			#region External
#pragma warning disable 1591 // Missing XML comment for publicly visible type or member

			[DllImport("NTemplate.dll", EntryPoint = "NFTemplateGetRecordCount")]
			private static extern int NFTemplateGetRecordCount(IntPtr hFTemplate, out int value);

			[DllImport("NTemplate.dll", EntryPoint = "NFTemplateGetRecord")]
			private static extern int NFTemplateGetRecord(IntPtr hFTemplate, int index, out IntPtr value);

			[DllImport("NTemplate.dll", EntryPoint = "NFTemplateGetRecordCapacity")]
			private static extern int NFTemplateGetRecordCapacity(IntPtr hTemplate, out int value);

			[DllImport("NTemplate.dll", EntryPoint = "NFTemplateSetRecordCapacity")]
			private static extern int NFTemplateSetRecordCapacity(IntPtr hTemplate, int value);

			[DllImport("NTemplate.dll", EntryPoint = "NFTemplateAddRecord")]
			private static extern int NFTemplateAddRecord(IntPtr hTemplate, ushort width, ushort height, ushort horzResolution, ushort vertResolution, uint flags, out IntPtr hRecord);

			[DllImport("NTemplate.dll", EntryPoint = "NFTemplateAddRecordFromMemory")]
			private static extern int NFTemplateAddRecordFromMemory(IntPtr hTemplate, IntPtr buffer, UIntPtr bufferSize, uint flags, out IntPtr hRecord);

			[DllImport("NTemplate.dll", EntryPoint = "NFTemplateAddRecordCopy")]
			private static extern int NFTemplateAddRecordCopy(IntPtr hTemplate, IntPtr hSrcRecord, out IntPtr hRecord);

			[DllImport("NTemplate.dll", EntryPoint = "NFTemplateRemoveRecord")]
			private static extern int NFTemplateRemoveRecord(IntPtr hTemplate, int index);

			[DllImport("NTemplate.dll", EntryPoint = "NFTemplateClearRecords")]
			private static extern int NFTemplateClearRecords(IntPtr hTemplate);

#pragma warning restore 1591 // Missing XML comment for publicly visible type or member
			#endregion

			#region Private fields

			private NFTemplate owner;

			#endregion

			#region Private methods

			internal RecordCollection(NFTemplate owner)
			{
				this.owner = owner;
				// The managed list capacity mirrors the native capacity so both lists grow
				// together.
				UpdateCapacity();
				int recordCount;
				NResult.Check(NFTemplateGetRecordCount(owner.Handle, out recordCount));
				for(int i = 0; i != recordCount; i++)
				{
					IntPtr hRecord;
					NResult.Check(NFTemplateGetRecord(owner.Handle, i, out hRecord));
					// Wrappers are added straight to InnerList, bypassing OnInsert, which would
					// otherwise throw NotSupportedException.
					Add(hRecord);
				}
			}

			private void UpdateCapacity()
			{
				int capacity;
				NResult.Check(NFTemplateGetRecordCapacity(owner.Handle, out capacity));
				GC.KeepAlive(owner);
				InnerList.Capacity = capacity;
			}

			private NFRecord Add(IntPtr hRecord)
			{
				NFRecord record = new Record(hRecord, owner);
				InnerList.Add(record);
				return record;
			}

			private void RemoveInternal(Record value)
			{
				// The owner is cleared before Dispose so the record is seen as detached and its
				// handle is not released by this wrapper.
				value.owner = null;
				value.Dispose();
			}

			private void ClearInternal()
			{
				int count = InnerList.Count;
				for (int i = 0; i != count; i++)
				{
					RemoveInternal((Record)InnerList[i]);
				}
			}

			#endregion

			#region Public methods

			protected override void OnClear()
			{
				// The native records are cleared first; the wrappers are only detached after that
				// succeeds, so a failure leaves both lists in step.
				NResult.Check(NFTemplateClearRecords(owner.Handle));
				GC.KeepAlive(owner);
				ClearInternal();
				base.OnClear();
			}

			protected override void OnInsert(int index, object value)
			{
				owner.Check();
				// Records can be added only through the Add overloads, which create the native
				// record; plain list insertion is refused.
				throw new NotSupportedException();
			}

			protected override void OnRemove(int index, object value)
			{
				// Removing from the native template by the same index keeps the native and managed
				// orders in step.
				NResult.Check(NFTemplateRemoveRecord(owner.Handle, index));
				GC.KeepAlive(owner);
				RemoveInternal((Record)value);
				base.OnRemove(index, value);
			}

			protected override void OnSet(int index, object oldValue, object newValue)
			{
				// Replacing a record in place has no native counterpart, so setting an item is
				// refused.
				owner.Check();
				throw new NotSupportedException();
			}

			/// <summary>
			/// Adds new template record.
			/// </summary>
			/// <param name="width">Horizontal size.</param>
			/// <param name="height">Vertical size.</param>
			/// <param name="horzResolution">Horizontal resolution in dpi.</param>
			/// <param name="vertResolution">Vertical resolution in dpi.</param>
			public NFRecord Add(ushort width, ushort height, ushort horzResolution, ushort vertResolution)
			{
				return Add(width, height, horzResolution, vertResolution, 0u);
			}

			/// <summary>
			/// Adds new template record.
			/// </summary>
			/// <param name="width">Horizontal size.</param>
			/// <param name="height">Vertical size.</param>
			/// <param name="horzResolution">Horizontal resolution in dpi.</param>
			/// <param name="vertResolution">Vertical resolution in dpi.</param>
			/// <param name="flags">Bitwise-OR combination of record flags.</param>
			public NFRecord Add(ushort width, ushort height, ushort horzResolution,
				ushort vertResolution, uint flags)
			{
				IntPtr handle;
				NResult.Check(NFTemplateAddRecord(owner.Handle, width, height, horzResolution, vertResolution, flags, out handle));
				GC.KeepAlive(owner);
				// The native add may grow capacity, so the managed capacity is refreshed before
				// the new wrapper is appended.
				UpdateCapacity();
				return Add(handle);
			}

			/// <summary>
			/// Adds record list from memory.
			/// </summary>
			/// <param name="buffer">An array of bytes containing the packed records.</param>
			public NFRecord Add(byte[] buffer)
			{
				return Add(buffer, 0u);
			}

			/// <summary>
			/// Adds record list from memory.
			/// </summary>
			/// <param name="buffer">An array of bytes containing the packed records.</param>
			/// <param name="flags">Bitwise-OR combination of record flags.</param>
			public NFRecord Add(byte[] buffer, uint flags)
			{
				if (buffer == null) throw new ArgumentNullException("buffer");
				GCHandle pinnedBuffer = GCHandle.Alloc(buffer, GCHandleType.Pinned);
				try
				{
					IntPtr handle;
					// The whole array is handed to the native add as one record buffer; one new
					// record handle is returned and wrapped.
					NResult.Check(NFTemplateAddRecordFromMemory(owner.Handle, pinnedBuffer.AddrOfPinnedObject(), new UIntPtr((uint)buffer.Length), flags, out handle));
					GC.KeepAlive(owner);
					UpdateCapacity();
					return Add(handle);
				}
				finally
				{
					pinnedBuffer.Free();
				}
			}

			/// <summary>
			/// Adds copy of record.
			/// </summary>
			/// <param name="srcRecord">Record to copy.</param>
			public NFRecord AddCopy(NFRecord srcRecord)
			{
				if (srcRecord == null) throw new ArgumentNullException("srcRecord");
				IntPtr handle;
				// The source record is copied into this template, so the new record stays
				// independent of srcRecord's lifetime.
				NResult.Check(NFTemplateAddRecordCopy(owner.Handle, srcRecord.Handle, out handle));
				GC.KeepAlive(owner);
				// Keeps srcRecord alive until the native copy has finished reading its handle.
				GC.KeepAlive(srcRecord);
				UpdateCapacity();
				return Add(handle);
			}

			/// <summary>
			/// Gets or sets the number of elements the list can contain.
			/// </summary>
			public int Capacity
			{
				get
				{
					int value;
					NResult.Check(NFTemplateGetRecordCapacity(owner.Handle, out value));
					GC.KeepAlive(owner);
					return value;
				}
				set
				{
					NResult.Check(NFTemplateSetRecordCapacity(owner.Handle, value));
					GC.KeepAlive(owner);
					// Reads back the native capacity after setting it, since the native side
					// decides the final value.
					UpdateCapacity();
				}
			}

			/// <summary>
			/// Gets selected record.
			/// </summary>
			/// <param name="index">Index of record.</param>
			public NFRecord this[int index]
			{
				get
				{
					// Reads only the managed wrapper list; the native template is not queried.
					return (NFRecord)InnerList[index];
				}
			}

			#endregion

			#region Internal methods

			internal void Dispose()
			{
				// Detaches and disposes every wrapper, then empties the list without calling
				// OnClear, so the native records are left untouched.
				ClearInternal();
				InnerList.Clear();
			}

			#endregion
		}

		#endregion
	}
}
