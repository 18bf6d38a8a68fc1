/*
 * Wraps a native record from NTemplate.dll in a managed NERecord object. Static helpers validate a
 * serialized buffer or read its width, height, position and quality without building a record.
 * Instances own a native handle that is created empty, parsed from a buffer, or cloned. Each
 * native call's status code goes to NResult.Check. Each byte[] overload pins its array, forwards
 * the address and length to the matching IntPtr overload, and unpins in a finally block. Saving
 * runs in a fixed order: GetSize first, then allocate a buffer, then Save into it.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.ConstrainedExecution;
using System.Runtime.InteropServices;
using System.Linq.Expressions;

namespace Neurotec.Biometrics
{
	public class NERecord : NObject, ICloneable
	{
		/// <summary>
		/// The imports with a Mem suffix, and NERecordCheck, read a raw buffer plus its length,
		/// while most of the others act on an existing record handle.
		/// </summary>
		[DllImport("NTemplate.dll", CallingConvention = CallingConvention.Winapi)]
		private static extern int NERecordGetMaxSize(UIntPtr featuresSize, out UIntPtr size);

		[DllImport("NTemplate.dll", CallingConvention = CallingConvention.Winapi)]
		private static extern int NERecordCheck(IntPtr buffer, UIntPtr bufferSize);

		[DllImport("NTemplate.dll", CallingConvention = CallingConvention.Winapi)]
		private static extern int NERecordGetWidthMem(IntPtr buffer, UIntPtr bufferSize, out ushort value);

		[DllImport("NTemplate.dll", CallingConvention = CallingConvention.Winapi)]
		private static extern int NERecordGetHeightMem(IntPtr buffer, UIntPtr bufferSize, out ushort value);

		[DllImport("NTemplate.dll", CallingConvention = CallingConvention.Winapi)]
		private static extern int NERecordGetPositionMem(IntPtr buffer, UIntPtr bufferSize, out NEPosition value);

		[DllImport("NTemplate.dll", CallingConvention = CallingConvention.Winapi)]
		private static extern int NERecordGetQualityMem(IntPtr buffer, UIntPtr bufferSize, out byte value);

		[DllImport("NTemplate.dll", CallingConvention = CallingConvention.Winapi)]
		private static extern int NERecordCreate(uint flags, out IntPtr hRecord);

		/// <summary>
		/// The Out attribute marks info as written by the native side and copied back into the
		/// InfoData object after the call, so the caller must pass an allocated object, or null as
		/// the overload without info does.
		/// </summary>
		[DllImport("NTemplate.dll", CallingConvention = CallingConvention.Winapi)]
		private static extern int NERecordCreateFromMemory(IntPtr buffer, UIntPtr bufferSize, uint flags, [Out, MarshalAs(UnmanagedType.LPStruct)] NERecordInfo.InfoData info, out IntPtr hRecord);

		[DllImport("NTemplate.dll", CallingConvention = CallingConvention.Winapi)]
		private static extern void NERecordFree(IntPtr hRecord);

		[DllImport("NTemplate.dll", CallingConvention = CallingConvention.Winapi)]
		private static extern int NERecordClone(IntPtr hRecord, out IntPtr hClonedRecord);

		[DllImport("NTemplate.dll", CallingConvention = CallingConvention.Winapi)]
		private static extern int NERecordGetSize(IntPtr hRecord, uint flags, out UIntPtr size);

		[DllImport("NTemplate.dll", CallingConvention = CallingConvention.Winapi)]
		private static extern int NERecordSaveToMemory(IntPtr hRecord, IntPtr buffer, UIntPtr bufferSize, uint flags, out UIntPtr size);

		[DllImport("NTemplate.dll", CallingConvention = CallingConvention.Winapi)]
		private static extern int NERecordGetWidth(IntPtr hRecord, out ushort value);

		[DllImport("NTemplate.dll", CallingConvention = CallingConvention.Winapi)]
		private static extern int NERecordGetHeight(IntPtr hRecord, out ushort value);

		[DllImport("NTemplate.dll", CallingConvention = CallingConvention.Winapi)]
		private static extern int NERecordGetPosition(IntPtr hRecord, out NEPosition value);

		[DllImport("NTemplate.dll", CallingConvention = CallingConvention.Winapi)]
		private static extern int NERecordSetPosition(IntPtr hRecord, NEPosition value);

		[DllImport("NTemplate.dll", CallingConvention = CallingConvention.Winapi)]
		private static extern int NERecordGetQuality(IntPtr hRecord, out byte value);

		[DllImport("NTemplate.dll", CallingConvention = CallingConvention.Winapi)]
		private static extern int NERecordSetQuality(IntPtr hRecord, byte value);

		/// <summary>
		/// Builds an empty native record with the given flags and returns its handle for the public
		/// constructors to take ownership of.
		/// </summary>
		private static IntPtr Create(uint flags)
		{
			IntPtr handle;
			NResult.Check(NERecordCreate(flags, out handle));
			return handle;
		}

		private static IntPtr Create(IntPtr buffer, int bufferSize, uint flags, out NERecordInfo info)
		{
			// Negative lengths are rejected before the uint cast, because the cast would wrap
			// them: for example, -1 would reach the native side as 4294967295.
			if (bufferSize < 0)
			{
				throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			}

			// The InfoData is allocated up front so that the native parser has an object to fill
			// while it reads the buffer.
			NERecordInfo.InfoData infoData = new NERecordInfo.InfoData();
			IntPtr handle;
			NResult.Check(NERecordCreateFromMemory(buffer, new UIntPtr((uint)bufferSize), flags, infoData, out handle));
			// This is reached only after NResult.Check has returned, so the NERecordInfo wraps the
			// already filled InfoData.
			info = new NERecordInfo(infoData, true);

			return handle;
		}

		private static IntPtr Create(byte[] buffer, uint flags, out NERecordInfo info)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");

			// A pinned handle stops the garbage collector from moving the array while native code
			// reads from its address.
			GCHandle gch = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return Create(gch.AddrOfPinnedObject(), buffer.Length, flags, out info);
			}
			finally
			{
				// Freeing in finally releases the pin even when Create throws on a bad buffer, so
				// the array never stays pinned.
				gch.Free();
			}
		}

		private static IntPtr Create(IntPtr buffer, int bufferSize, uint flags)
		{
			if (bufferSize < 0)
			{
				throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			}
			IntPtr handle;
			// Passing null for the info struct lets the native parser run without reporting the
			// extra info.
			NResult.Check(NERecordCreateFromMemory(buffer, new UIntPtr((uint)bufferSize), flags, null, out handle));
			return handle;
		}

		private static IntPtr Create(byte[] buffer, uint flags)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");

			GCHandle gch = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return Create(gch.AddrOfPinnedObject(), buffer.Length, flags);
			}
			finally
			{
				gch.Free();
			}
		}

		/// <summary>
		/// Asks the native side for the largest record size that fits the given features size, and
		/// returns it as an int.
		/// </summary>
		public static int GetMaxSize(UIntPtr featuresSize)
		{
			UIntPtr size;
			NResult.Check(NERecordGetMaxSize(featuresSize, out size));
			return (int)size.ToUInt32();
		}

		/// <summary>
		/// Runs the native validation on a serialized buffer without creating a record or keeping
		/// any handle.
		/// </summary>
		public static void Check(IntPtr buffer, int bufferSize)
		{
			if (bufferSize < 0)
			{
				throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			}
			NResult.Check(NERecordCheck(buffer, new UIntPtr((uint)bufferSize)));
		}

		public static void Check(byte[] buffer)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");

			GCHandle gch = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				Check(gch.AddrOfPinnedObject(), buffer.Length);
			}
			finally
			{
				gch.Free();
			}
		}

		/// <summary>
		/// Reads the width field directly from serialized bytes, which avoids the cost of parsing
		/// and owning a full native record.
		/// </summary>
		public static ushort GetWidth(IntPtr buffer, int bufferSize)
		{
			if (bufferSize < 0)
			{
				throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			}
			ushort value;
			NResult.Check(NERecordGetWidthMem(buffer, new UIntPtr((uint)bufferSize), out value));
			return value;
		}

		public static ushort GetWidth(byte[] buffer)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");

			GCHandle gch = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return GetWidth(gch.AddrOfPinnedObject(), buffer.Length);
			}
			finally
			{
				gch.Free();
			}
		}

		public static ushort GetHeight(IntPtr buffer, int bufferSize)
		{
			if (bufferSize < 0)
			{
				throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			}
			ushort value;
			NResult.Check(NERecordGetHeightMem(buffer, new UIntPtr((uint)bufferSize), out value));
			return value;
		}

		public static ushort GetHeight(byte[] buffer)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");

			GCHandle gch = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return GetHeight(gch.AddrOfPinnedObject(), buffer.Length);
			}
			finally
			{
				gch.Free();
			}
		}

		public static NEPosition GetPosition(IntPtr buffer, int bufferSize)
		{
			if (bufferSize < 0)
			{
				throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			}
			NEPosition value;
			NResult.Check(NERecordGetPositionMem(buffer, new UIntPtr((uint)bufferSize), out value));
			return value;
		}

		public static NEPosition GetPosition(byte[] buffer)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");

			GCHandle gch = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return GetPosition(gch.AddrOfPinnedObject(), buffer.Length);
			}
			finally
			{
				gch.Free();
			}
		}

		public static byte GetQuality(IntPtr buffer, int bufferSize)
		{
			if (bufferSize < 0)
			{
				throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			}
			byte value;
			NResult.Check(NERecordGetQualityMem(buffer, new UIntPtr((uint)bufferSize), out value));
			return value;
		}

		public static byte GetQuality(byte[] buffer)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");

			GCHandle gch = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return GetQuality(gch.AddrOfPinnedObject(), buffer.Length);
			}
			finally
			{
				gch.Free();
			}
		}

		/// <summary>
		/// The new keyword hides the base FromHandle so that callers get an NERecord back; this
		/// overload takes ownership of the handle.
		/// </summary>
		public static new NERecord FromHandle(IntPtr handle)
		{
			return FromHandle(handle, true);
		}

		/// <summary>
		/// With ownsHandle false, the wrapper uses a handle that something else keeps and releases.
		/// </summary>
		public static new NERecord FromHandle(IntPtr handle, bool ownsHandle)
		{
			return new NERecord(handle, ownsHandle);
		}

		/// <summary>
		/// Every public constructor ends here with ownsHandle true, so a record built from flags or
		/// from a buffer always owns its native handle.
		/// </summary>
		protected NERecord(IntPtr handle, bool ownsHandle)
			: base(handle, ownsHandle)
		{

		}

		/// <summary>
		/// Chains to the flags constructor with flags 0, which gives an empty record.
		/// </summary>
		public NERecord()
			: this(0u)
		{

		}

		public NERecord(uint flags)
			: this(Create(flags), true)
		{

		}

		public NERecord(IntPtr buffer, int bufferLength)
			: this(Create(buffer, bufferLength, 0), true)
		{

		}

		public NERecord(IntPtr buffer, int bufferLength, uint flags)
			: this(Create(buffer, bufferLength, flags), true)
		{

		}

		/// <summary>
		/// Info-returning overloads with no flags forward 0 as the flags, so the flags overload
		/// stays the only path that fills info.
		/// </summary>
		public NERecord(IntPtr buffer, int bufferLength, out NERecordInfo info)
			: this(buffer, bufferLength, 0, out info)
		{

		}

		public NERecord(IntPtr buffer, int bufferLength, uint flags, out NERecordInfo info)
			: this(Create(buffer, bufferLength, flags, out info), true)
		{

		}

		public NERecord(byte[] buffer)
			: this(Create(buffer, 0), true)
		{

		}

		public NERecord(byte[] buffer, uint flags)
			: this(Create(buffer, flags), true)
		{

		}

		public NERecord(byte[] buffer, out NERecordInfo info)
			: this(buffer, 0, out info)
		{

		}

		public NERecord(byte[] buffer, uint flags, out NERecordInfo info)
			: this(Create(buffer, flags, out info), true)
		{

		}

		/// <summary>
		/// Releases the native record through NERecordFree; the base class decides when this runs.
		/// </summary>
		protected override void FreeHandle(IntPtr handle)
		{
			NERecordFree(handle);
		}

		/// <summary>
		/// Returns the number of bytes a save with the same flags will need, which Save(uint) uses
		/// to size its array.
		/// </summary>
		public int GetSize(uint flags)
		{
			UIntPtr size;
			NResult.Check(NERecordGetSize(Handle, flags, out size));
			// KeepAlive keeps this object reachable until the native call has returned, so it
			// cannot be collected while Handle is still in use.
			GC.KeepAlive(this);
			return (int)size.ToUInt32();
		}

		public int GetSize()
		{
			return GetSize(0);
		}

		/// <summary>
		/// Writes the record into caller memory of at most bufferSize bytes and returns the size
		/// the native side reports.
		/// </summary>
		public int Save(IntPtr buffer, int bufferSize, uint flags)
		{
			if (bufferSize < 0)
			{
				throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			}
			UIntPtr size;
			NResult.Check(NERecordSaveToMemory(Handle, buffer, new UIntPtr((uint)bufferSize), flags, out size));
			GC.KeepAlive(this);
			return (int)size.ToUInt32();
		}

		public int Save(byte[] buffer, uint flags)
		{
			// A null array is passed on as a zero pointer with length 0 rather than throwing,
			// unlike the other byte[] overloads.
			if (buffer == null)
			{
				return Save(IntPtr.Zero, 0, flags);
			}
			GCHandle gch = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return Save(gch.AddrOfPinnedObject(), buffer.Length, flags);
			}
			finally
			{
				gch.Free();
			}
		}

		/// <summary>
		/// This is a two-pass save. For example, if GetSize returns 120, a 120-byte array is filled
		/// and returned only when Save also reports 120; any other count throws.
		/// </summary>
		public byte[] Save(uint flags)
		{
			int size = GetSize(flags);
			byte[] buffer = new byte[size];
			int writtenSize = Save(buffer, flags);
			if (writtenSize != size)
			{
				throw new Exception("Packed and calculated size of NERecord do not match");
			}
			else
			{
				return buffer;
			}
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

		/// <summary>
		/// Each read makes a fresh native call, so the value always reflects the current native
		/// state and is never cached.
		/// </summary>
		public ushort Width
		{
			get
			{
				ushort value;
				NResult.Check(NERecordGetWidth(Handle, out value));
				GC.KeepAlive(this);
				return value;
			}
		}

		public ushort Height
		{
			get
			{
				ushort value;
				NResult.Check(NERecordGetHeight(Handle, out value));
				GC.KeepAlive(this);
				return value;
			}
		}

		public NEPosition Position
		{
			get
			{
				NEPosition value;
				NResult.Check(NERecordGetPosition(Handle, out value));
				GC.KeepAlive(this);
				return value;
			}
			// The setter writes straight to the native record; any status the native side rejects
			// reaches NResult.Check.
			set
			{
				NResult.Check(NERecordSetPosition(Handle, value));
				GC.KeepAlive(this);
			}
		}

		public byte Quality
		{
			get
			{
				byte value;
				NResult.Check(NERecordGetQuality(Handle, out value));
				GC.KeepAlive(this);
				return value;
			}
			set
			{
				// As with Position, the value changes the native record itself and is not stored
				// on the managed side.
				NResult.Check(NERecordSetQuality(Handle, value));
				GC.KeepAlive(this);
			}
		}

		/// <summary>
		/// The native clone yields a separate handle that the new wrapper owns, so the clone and
		/// the original are freed independently; the result is typed object to satisfy ICloneable.
		/// </summary>
		public object Clone()
		{
			IntPtr hClonedRecord;
			NResult.Check(NERecordClone(Handle, out hClonedRecord));
			GC.KeepAlive(this);
			return new NERecord(hClonedRecord, true);
		}
	}
}
