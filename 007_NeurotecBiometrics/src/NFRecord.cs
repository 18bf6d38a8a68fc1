using System;
using System.Collections;
using System.Runtime.InteropServices;
using UInt32 = System.UInt32;

namespace Neurotec.Biometrics
{
	/// <summary>Represents a standard ANSI/NIST fingerprint record.</summary>
	public class NFRecord : NObject, ICloneable
	{
		/// <summary>Specifies the resolution, in ppi, of a standard fingerprint record.</summary>
		public const ushort Resolution = 500;
		/// <summary>Specifies the maximum fingerprint image width or height, in pixels.</summary>
		public const ushort MaxDimension = 2047;
		/// <summary>Standard block size for certain fingerprint properties (such as ridge counts).</summary>
		public const int BlockSize = 16;
		/// <summary>Specifies the maximum width or height for arrays of orientations stored as a 1-byte word with binary values shifted left by 1 bit.</summary>
		public const ushort MaxBlockedOrientsDimension = MaxDimension / BlockSize + 1;
		/// <summary>Specifies the maximum number of minutiae attributable to a fingerprint.</summary>
		public const int MaxMinutiaCount = 255;
		/// <summary>Specifies the maximum number of cores attributable to a fingerprint.</summary>
		public const int MaxCoreCount = 15;
		/// <summary>Specifies the maximum number of deltas attributable to a fingerprint.</summary>
		public const int MaxDeltaCount = 15;
		/// <summary>Specifies the maximum number of double cores attributable to a fingerprint.</summary>
		public const int MaxDoubleCoreCount = 15;
		/// <summary>Quick creation flag instructing not to compute ridge counts.</summary>
		public const uint FlagSkipRidgeCounts = 0x10000;
		/// <summary>Quick creation flag instructing not to compute singular points.</summary>
		public const uint FlagSkipSingularPoints = 0x20000;
		/// <summary>Quick creation flag instructing not to compute block orientations.</summary>
		public const uint FlagSkipBlockedOrients = 0x40000;
		/// <summary>File serialization flag instructing to save min block orientations.</summary>
		public const uint FlagSaveBlockedOrients = 0x40000;
		/// <summary>Quick creation flag instructing not to compute fingerprint qualities</summary>
		public const uint FlagSkipQualities = 0x100000;
		/// <summary>Quick creation flag instructing not to compute fingerprint curvatures</summary>
		public const uint FlagSkipCurvatures = 0x200000;
		/// <summary>Quick creation flag instructing not to compute fingerprint G values</summary>
		public const uint FlagSkipGs = 0x400000;

		/// <summary>
		/// The two block-orientation dimensions are part of the size estimate; the shorter public
		/// overloads pass 0 for both.
		/// </summary>
		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetMaxSize")]
		private static extern int NFRecordGetMaxSize(NFMinutiaFormat minutiaFormat, int minutiaCount,
			NFRidgeCountsType ridgeCountsType, int coreCount, int deltaCount, int doubleCoreCount, int boWidth,
			int boHeight, out UIntPtr size);

		// ReSharper disable InconsistentNaming
		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetMaxSizeV1")]
		private static extern int NFRecordGetMaxSizeV1(NFMinutiaFormat minutiaFormat, int minutiaCount, int coreCount,
			int deltaCount, int doubleCoreCount, int boWidth, int boHeight, out UIntPtr size);
		// ReSharper restore InconsistentNaming

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordCheck")]
		private static extern int NFRecordCheck(IntPtr buffer, UIntPtr bufferSize);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetWidthMem")]
		private static extern int NFRecordGetWidthMem(IntPtr buffer, UIntPtr bufferSize, out ushort value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetHeightMem")]
		private static extern int NFRecordGetHeightMem(IntPtr buffer, UIntPtr bufferSize, out ushort value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetHorzResolutionMem")]
		private static extern int NFRecordGetHorzResolutionMem(IntPtr buffer, UIntPtr bufferSize, out ushort value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetVertResolutionMem")]
		private static extern int NFRecordGetVertResolutionMem(IntPtr buffer, UIntPtr bufferSize, out ushort value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetPositionMem")]
		private static extern int NFRecordGetPositionMem(IntPtr buffer, UIntPtr bufferSize, out NFPosition value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetImpressionTypeMem")]
		private static extern int NFRecordGetImpressionTypeMem(IntPtr buffer, UIntPtr bufferSize,
			out NFImpressionType value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetPatternClassMem")]
		private static extern int NFRecordGetPatternClassMem(IntPtr buffer, UIntPtr bufferSize,
			out NFPatternClass value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetQualityMem")]
		private static extern int NFRecordGetQualityMem(IntPtr buffer, UIntPtr bufferSize, out byte value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetGMem")]
		private static extern int NFRecordGetGMem(IntPtr buffer, UIntPtr bufferSize, out byte value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetCbeffProductTypeMem")]
		private static extern int NFRecordGetCbeffProductTypeMem(IntPtr buffer, UIntPtr bufferSize, out ushort value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordCreate")]
		private static extern int NFRecordCreate(ushort width, ushort height, ushort horzResolution, ushort vertResolution,
			uint flags, out IntPtr hRecord);

		/// <summary>
		/// The info object is filled by native code. Passing null, as the info-less Create does,
		/// skips filling it.
		/// </summary>
		[DllImport("NTemplate.dll", EntryPoint = "NFRecordCreateFromMemory")]
		private static extern int NFRecordCreateFromMemory(IntPtr buffer, UIntPtr bufferSize, uint flags,
			[Out, MarshalAs(UnmanagedType.LPStruct)] NFRecordInfo.InfoData info, out IntPtr hRecord);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordFree")]
		private static extern void NFRecordFree(IntPtr hRecord);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordClone")]
		private static extern int NFRecordClone(IntPtr hRecord, out IntPtr hClonedRecord);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetSize")]
		private static extern int NFRecordGetSize(IntPtr hRecord, UInt32 flags, out UIntPtr size);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetSizeV1")]
		private static extern int NFRecordGetSizeV1(IntPtr hRecord, UInt32 flags, out UIntPtr size);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordSaveToMemory")]
		private static extern int NFRecordSaveToMemory(IntPtr hRecord, IntPtr buffer, UIntPtr bufferSize, uint flags,
			out UIntPtr size);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordSaveToMemoryV1")]
		private static extern int NFRecordSaveToMemoryV1(IntPtr hRecord, IntPtr buffer, UIntPtr bufferSize, uint flags,
			out UIntPtr size);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordSortMinutiae")]
		private static extern int NFRecordSortMinutiae(IntPtr hRecord, NFMinutiaOrder order);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordTruncateMinutiaeByQuality")]
		private static extern int NFRecordTruncateMinutiaeByQuality(IntPtr hRecord, byte threshold, int maxCount);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordTruncateMinutiae")]
		private static extern int NFRecordTruncateMinutiae(IntPtr hRecord, int maxCount);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetWidth")]
		private static extern int NFRecordGetWidth(IntPtr hRecord, out ushort value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetHeight")]
		private static extern int NFRecordGetHeight(IntPtr hRecord, out ushort value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetHorzResolution")]
		private static extern int NFRecordGetHorzResolution(IntPtr hRecord, out ushort value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetVertResolution")]
		private static extern int NFRecordGetVertResolution(IntPtr hRecord, out ushort value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetPosition")]
		private static extern int NFRecordGetPosition(IntPtr hRecord, out NFPosition value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordSetPosition")]
		private static extern int NFRecordSetPosition(IntPtr hRecord, NFPosition value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetImpressionType")]
		private static extern int NFRecordGetImpressionType(IntPtr hRecord, out NFImpressionType value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordSetImpressionType")]
		private static extern int NFRecordSetImpressionType(IntPtr hRecord, NFImpressionType value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetPatternClass")]
		private static extern int NFRecordGetPatternClass(IntPtr hRecord, out NFPatternClass value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordSetPatternClass")]
		private static extern int NFRecordSetPatternClass(IntPtr hRecord, NFPatternClass value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetQuality")]
		private static extern int NFRecordGetQuality(IntPtr hRecord, out byte value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordSetQuality")]
		private static extern int NFRecordSetQuality(IntPtr hRecord, byte value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetG")]
		private static extern int NFRecordGetG(IntPtr hRecord, out byte value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordSetG")]
		private static extern int NFRecordSetG(IntPtr hRecord, byte value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetCbeffProductType")]
		private static extern int NFRecordGetCbeffProductType(IntPtr hRecord, out ushort value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordSetCbeffProductType")]
		private static extern int NFRecordSetCbeffProductType(IntPtr hRecord, ushort value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetRidgeCountsType")]
		private static extern int NFRecordGetRidgeCountsType(IntPtr hRecord, out NFRidgeCountsType value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordSetRidgeCountsType")]
		private static extern int NFRecordSetRidgeCountsType(IntPtr hRecord, NFRidgeCountsType value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetMinutiaFormat")]
		private static extern int NFRecordGetMinutiaFormat(IntPtr hRecord, out NFMinutiaFormat value);

		[DllImport("NTemplate.dll", EntryPoint = "NFRecordSetMinutiaFormat")]
		private static extern int NFRecordSetMinutiaFormat(IntPtr hRecord, NFMinutiaFormat value);

		private MinutiaCollection minutiae;
		private MinutiaNeighborsCollection minutiaeNeighbors;
		private CoreCollection cores;
		private DeltaCollection deltas;
		private DoubleCoreCollection doubleCores;

		/// <summary>
		/// Returns a new native handle. The caller's constructor takes ownership of it, and a
		/// nonzero NResult code throws before any handle is returned.
		/// </summary>
		private static IntPtr Create(ushort width, ushort height, ushort horzResolution, ushort vertResolution,
			uint flags)
		{
			IntPtr handle;
			NResult.Check(NFRecordCreate(width, height, horzResolution, vertResolution, flags, out handle));
			return handle;
		}

		/// <summary>
		/// Creates a record from serialized memory and also returns the header info that the native
		/// loader fills in. The info is wrapped only after the native call succeeds, so a failed
		/// load never yields a partial info object.
		/// </summary>
		private static IntPtr Create(IntPtr buffer, int bufferSize, uint flags, out NFRecordInfo info)
		{
			// Rejects negative sizes before the uint cast; otherwise -1 would reach native code as
			// 4294967295.
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			// The native side writes into this preallocated object, so it must exist before the
			// call.
			NFRecordInfo.InfoData infoData = new NFRecordInfo.InfoData();
			IntPtr handle;
			NResult.Check(NFRecordCreateFromMemory(buffer, new UIntPtr((uint)bufferSize), flags, infoData, out handle));
			info = new NFRecordInfo(infoData, true);
			return handle;
		}

		/// <summary>
		/// The array is pinned so the garbage collector cannot move it while native code reads
		/// through the raw address. The handle is freed in finally even when loading throws.
		/// </summary>
		private static IntPtr Create(byte[] buffer, uint flags, out NFRecordInfo info)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");
			GCHandle gch = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return Create(gch.AddrOfPinnedObject(), buffer.Length, flags, out info);
			}
			finally
			{
				gch.Free();
			}
		}

		/// <summary>
		/// Same as the overload above, but passes null for the info so native code skips filling
		/// it.
		/// </summary>
		private static IntPtr Create(IntPtr buffer, int bufferSize, uint flags)
		{
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			IntPtr handle;
			NResult.Check(NFRecordCreateFromMemory(buffer, new UIntPtr((uint)bufferSize), flags, null, out handle));
			return handle;
		}

		/// <summary>
		/// Pins the array for the native call and always releases the pin.
		/// </summary>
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
		/// One byte unit is 1/256 of a turn, that is π/128 radians: 64 gives π/2 and 128 gives π.
		/// </summary>
		internal static double AngleToDouble(byte value)
		{
			return value * Math.PI / 128;
		}

		/// <summary>
		/// Normalizes the angle into [0, 2π) first, so negative or multi-turn inputs land in the
		/// same byte as their equivalent: -π/2 becomes 3π/2 and then 192. One full turn is 256
		/// units, so π/2 gives 64. Input just under 2π rounds to 256, which the byte cast wraps to
		/// 0.
		/// </summary>
		internal static byte AngleFromDouble(double value)
		{
			value -= Math.Floor(value / (Math.PI * 2)) * (Math.PI * 2);
			return (byte)(int)Math.Round(value * 128 / Math.PI);
		}

		/// <summary>
		/// Same scale as AngleToDouble, but -1 or any value outside 0..255 means "no angle" and
		/// gives NaN instead of throwing.
		/// </summary>
		internal static double AngleToDoubleN(int value)
		{
			if (value >= 0 && value < 256)
			{
				return value * Math.PI / 128;
			}
			return double.NaN;
		}

		/// <summary>
		/// Reverse of AngleToDoubleN: NaN gives -1, and any other value gives 0..255 through the
		/// same normalization and byte wrap as AngleFromDouble.
		/// </summary>
		internal static int AngleFromDoubleN(double value)
		{
			if (double.IsNaN(value))
			{
				return -1;
			}
			value -= Math.Floor(value / (Math.PI * 2)) * (Math.PI * 2);
			return (byte)(int)Math.Round(value * 128 / Math.PI);
		}

		/// <summary>
		/// Formats a byte angle in degrees rounded to one decimal: 64 gives "90°" and 1 (1.40625°)
		/// gives "1.4°". -1 gives "None", and values outside -1..255 are printed as plain integers
		/// rather than rejected.
		/// </summary>
		internal static string AngleToString(int value)
		{
			if (value >= -1 && value < 256)
			{
				if (value != -1) return Math.Round(AngleToDouble((byte)value) * 180 / Math.PI * 10) / 10 + "°";
				return "None";
			}
			return value.ToString();
		}

		/// <summary>Returns the maximum possible size of a standard fingerprint record according to the specified parameters.</summary>
		/// <param name="minutiaFormat">Type of a standard fingerprint record minutiae.</param>
		/// <param name="minutiaCount">Number of minutiae.</param>
		/// <param name="ridgeCountsType">Type of neighbor ridge counts.</param>
		/// <param name="coreCount">Number of cores.</param>
		/// <param name="deltaCount">Number of deltas.</param>
		/// <param name="doubleCoreCount">Number of double cores.</param>
		/// <returns>Maximum size, in bytes, of the serialized representation of the record.</returns>
		public static int GetMaxSize(NFMinutiaFormat minutiaFormat, int minutiaCount, NFRidgeCountsType ridgeCountsType,
			int coreCount, int deltaCount, int doubleCoreCount)
		{
			// Passes 0 x 0 block orientations, so the estimate leaves out the orientation array.
			return GetMaxSize(minutiaFormat, minutiaCount, ridgeCountsType, coreCount, deltaCount, doubleCoreCount, 0, 0);
		}

		/// <summary>
		/// Returns the maximum possible size of a standard fingerprint record according to the specified parameters.
		/// </summary>
		/// <param name="minutiaFormat">Type of a standard fingerprint record minutiae.</param>
		/// <param name="minutiaCount">Number of minutiae.</param>
		/// <param name="ridgeCountsType">Type of neighbor ridge counts.</param>
		/// <param name="coreCount">Number of cores.</param>
		/// <param name="deltaCount">Number of deltas.</param>
		/// <param name="doubleCoreCount">Number of double cores.</param>
		/// <param name="boWidth">Width of the block orientation array.</param>
		/// <param name="boHeight">Height of the block orientation array.</param>
		/// <returns>Maximum size, in bytes, of the serialized representation of the record.</returns>
		public static int GetMaxSize(NFMinutiaFormat minutiaFormat, int minutiaCount, NFRidgeCountsType ridgeCountsType,
			int coreCount, int deltaCount, int doubleCoreCount, int boWidth, int boHeight)
		{
			UIntPtr size;
			NResult.Check(NFRecordGetMaxSize(minutiaFormat, minutiaCount, ridgeCountsType, coreCount, deltaCount,
				doubleCoreCount, boWidth, boHeight, out size));
			// The native size is pointer-sized. Only the low 32 bits are read, and the value is
			// then reinterpreted as int.
			return (int)size.ToUInt32();
		}

		/// <summary>
		/// Returns the maximum possible size of a standard fingerprint record according to the specified parameters (deprecated).
		/// </summary>
		/// <param name="minutiaFormat">Type of a standard fingerprint record minutiae.</param>
		/// <param name="minutiaCount">Number of minutiae.</param>
		/// <param name="coreCount">Number of cores.</param>
		/// <param name="deltaCount">Number of deltas.</param>
		/// <param name="doubleCoreCount">Number of double cores.</param>
		/// <returns>Maximum size, in bytes, of the serialized representation of the record.</returns>
		public static int GetMaxSizeV1(NFMinutiaFormat minutiaFormat, int minutiaCount, int coreCount, int deltaCount,
			int doubleCoreCount)
		{
			// Passes 0 x 0 block orientations, as in GetMaxSize.
			return GetMaxSizeV1(minutiaFormat, minutiaCount, coreCount, deltaCount, doubleCoreCount, 0, 0);
		}

		/// <summary>
		/// Returns the maximum possible size of a standard fingerprint record according to the specified parameters (deprecated).
		/// </summary>
		/// <param name="minutiaFormat">Type of a standard fingerprint record minutiae.</param>
		/// <param name="minutiaCount">Number of minutiae.</param>
		/// <param name="coreCount">Number of cores.</param>
		/// <param name="deltaCount">Number of deltas.</param>
		/// <param name="doubleCoreCount">Number of double cores.</param>
		/// <param name="boWidth">Width of the block orientation array.</param>
		/// <param name="boHeight">Height of the block orientation array.</param>
		/// <returns>Maximum size, in bytes, of the serialized representation of the record.</returns>
		public static int GetMaxSizeV1(NFMinutiaFormat minutiaFormat, int minutiaCount, int coreCount, int deltaCount,
			int doubleCoreCount, int boWidth, int boHeight)
		{
			UIntPtr size;
			NResult.Check(NFRecordGetMaxSizeV1(minutiaFormat, minutiaCount, coreCount, deltaCount, doubleCoreCount, boWidth,
				boHeight, out size));
			// Same 32-bit narrowing of the native size as in GetMaxSize.
			return (int)size.ToUInt32();
		}

		/// <summary>Checks if the specified memory block contains a valid standard fingerprint record.</summary>
		/// <param name="buffer">Buffer containing standard fingerprint record in its serialized format.</param>
		/// <param name="bufferSize">Size of buffer, in bytes.</param>
		/// <exception cref="ArgumentOutOfRangeException">bufferSize is less than zero.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		public static void Check(IntPtr buffer, int bufferSize)
		{
			// Negative sizes are rejected here because the uint cast below would turn them into
			// huge values.
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			// Validation is left entirely to the native library; NResult.Check turns its error
			// code into an exception.
			NResult.Check(NFRecordCheck(buffer, new UIntPtr((uint)bufferSize)));
		}

		/// <summary>Checks if the specified memory block contains a valid standard fingerprint record.</summary>
		/// <param name="buffer">Buffer containing standard fingerprint record in its serialized format. Cannot be <see langword="null"/>.</param>
		/// <exception cref="ArgumentNullException">buffer is a <see langword="null"/> reference.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		public static void Check(byte[] buffer)
		{
			// A null array is rejected before pinning, because GCHandle.Alloc cannot pin a missing
			// buffer.
			if (buffer == null) throw new ArgumentNullException("buffer");
			// The pin keeps the array in place while native code reads it, and finally releases it
			// on both success and failure.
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
		/// Gets the width, in pixels, of the specified source FIR image, which can be either a serialized standard fingerprint record, or an uncompressed ANSI/NIST FIR image.
		/// </summary>
		/// <param name="buffer">Serialized buffer containing a standard fingerprint record, or an uncompressed ANSI/NIST FIR image.</param>
		/// <param name="bufferSize">Size of buffer, in bytes.</param>
		/// <exception cref="ArgumentOutOfRangeException">bufferSize is less than zero.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public static ushort GetWidth(IntPtr buffer, int bufferSize)
		{
			// Every *Mem reader below follows the same pattern: a negative size throws, then the
			// native library parses only the header of the buffer, without creating a record
			// handle.
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			ushort value;
			NResult.Check(NFRecordGetWidthMem(buffer, new UIntPtr((uint)bufferSize), out value));
			return value;
		}

		/// <summary>
		/// Gets the width, in pixels, of the specified source FIR image, which can be either a serialized standard fingerprint record, or an uncompressed ANSI/NIST FIR image.
		/// </summary>
		/// <param name="buffer">Serialized buffer containing a standard fingerprint record, or an uncompressed ANSI/NIST FIR image.</param>
		/// <exception cref="ArgumentNullException">buffer is a <see langword="null"/> reference.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public static ushort GetWidth(byte[] buffer)
		{
			// Every byte[] reader below pins the array for the duration of the native read and
			// unpins it in finally.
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

		/// <summary>
		/// Gets the height, in pixels, of the specified source FIR image, which can be either a serialized standard fingerprint record, or an uncompressed ANSI/NIST FIR image.
		/// </summary>
		/// <param name="buffer">Serialized buffer containing a standard fingerprint record, or an uncompressed ANSI/NIST FIR image.</param>
		/// <param name="bufferSize">Size of buffer, in bytes.</param>
		/// <exception cref="ArgumentOutOfRangeException">bufferSize is less than zero.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public static ushort GetHeight(IntPtr buffer, int bufferSize)
		{
			// Same negative-size guard as the other header readers.
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			ushort value;
			NResult.Check(NFRecordGetHeightMem(buffer, new UIntPtr((uint)bufferSize), out value));
			return value;
		}

		/// <summary>
		/// Gets the height, in pixels, of the specified source FIR image, which can be either a serialized standard fingerprint record, or an uncompressed ANSI/NIST FIR image.
		/// </summary>
		/// <param name="buffer">Serialized buffer containing a standard fingerprint record, or an uncompressed ANSI/NIST FIR image.</param>
		/// <exception cref="ArgumentNullException">buffer is a <see langword="null"/> reference.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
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

		/// <summary>
		/// Gets the horizontal scan resolution, in pixels per inch (ppi), of the specified source FIR image, which can be either a serialized standard fingerprint record, or an uncompressed ANSI/NIST FIR image.
		/// </summary>
		/// <param name="buffer">Serialized buffer containing a standard fingerprint record, or an uncompressed ANSI/NIST FIR image.</param>
		/// <param name="bufferSize">Size of buffer, in bytes.</param>
		/// <exception cref="ArgumentOutOfRangeException">bufferSize is less than zero.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public static ushort GetHorzResolution(IntPtr buffer, int bufferSize)
		{
			// Same negative-size guard as the other header readers.
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			ushort value;
			NResult.Check(NFRecordGetHorzResolutionMem(buffer, new UIntPtr((uint)bufferSize), out value));
			return value;
		}

		/// <summary>
		/// Gets the horizontal scan resolution, in pixels per inch (ppi), of the specified source FIR image, which can be either a serialized standard fingerprint record, or an uncompressed ANSI/NIST FIR image.
		/// </summary>
		/// <param name="buffer">Serialized buffer containing a standard fingerprint record, or an uncompressed ANSI/NIST FIR image.</param>
		/// <exception cref="ArgumentNullException">buffer is a <see langword="null"/> reference.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public static ushort GetHorzResolution(byte[] buffer)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");
			GCHandle gch = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return GetHorzResolution(gch.AddrOfPinnedObject(), buffer.Length);
			}
			finally
			{
				gch.Free();
			}
		}

		/// <summary>
		/// Gets the vertical scan resolution, in pixels per inch (ppi), of the specified source FIR image, which can be either a serialized standard fingerprint record, or an uncompressed ANSI/NIST FIR image.
		/// </summary>
		/// <param name="buffer">Serialized buffer containing a standard fingerprint record, or an uncompressed ANSI/NIST FIR image.</param>
		/// <param name="bufferSize">Size of buffer, in bytes.</param>
		/// <exception cref="ArgumentOutOfRangeException">bufferSize is less than zero.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public static ushort GetVertResolution(IntPtr buffer, int bufferSize)
		{
			// Same negative-size guard as the other header readers.
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			ushort value;
			NResult.Check(NFRecordGetVertResolutionMem(buffer, new UIntPtr((uint)bufferSize), out value));
			return value;
		}

		/// <summary>
		/// Gets the vertical scan resolution, in pixels per inch (ppi), of the specified source FIR image, which can be either a serialized standard fingerprint record, or an uncompressed ANSI/NIST FIR image.
		/// </summary>
		/// <param name="buffer">Serialized buffer containing a standard fingerprint record, or an uncompressed ANSI/NIST FIR image.</param>
		/// <exception cref="ArgumentNullException">buffer is a <see langword="null"/> reference.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public static ushort GetVertResolution(byte[] buffer)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");
			GCHandle gch = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return GetVertResolution(gch.AddrOfPinnedObject(), buffer.Length);
			}
			finally
			{
				gch.Free();
			}
		}

		/// <summary>
		/// Gets the position of the finger represented by the source standard fingerprint record.
		/// </summary>
		/// <param name="buffer">Serialized buffer containing a standard fingerprint record.</param>
		/// <param name="bufferSize">Size of buffer, in bytes.</param>
		/// <exception cref="ArgumentOutOfRangeException">bufferSize is less than zero.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public static NFPosition GetPosition(IntPtr buffer, int bufferSize)
		{
			// Same negative-size guard as the other header readers.
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			NFPosition value;
			NResult.Check(NFRecordGetPositionMem(buffer, new UIntPtr((uint)bufferSize), out value));
			return value;
		}

		/// <summary>
		/// Gets the position of the finger represented by the source standard fingerprint record.
		/// </summary>
		/// <param name="buffer">Serialized buffer containing a standard fingerprint record.</param>
		/// <exception cref="ArgumentNullException">buffer is a <see langword="null"/> reference.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public static NFPosition GetPosition(byte[] buffer)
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

		/// <summary>
		/// Gets the impression type of a fingerprint impression represented by the source standard fingerprint record.
		/// </summary>
		/// <param name="buffer">Serialized buffer containing a standard fingerprint record.</param>
		/// <param name="bufferSize">Size of buffer, in bytes.</param>
		/// <exception cref="ArgumentOutOfRangeException">bufferSize is less than zero.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public static NFImpressionType GetImpressionType(IntPtr buffer, int bufferSize)
		{
			// Same negative-size guard as the other header readers.
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			NFImpressionType value;
			NResult.Check(NFRecordGetImpressionTypeMem(buffer, new UIntPtr((uint)bufferSize), out value));
			return value;
		}

		/// <summary>
		/// Gets the impression type of a fingerprint impression represented by the source standard fingerprint record.
		/// </summary>
		/// <param name="buffer">Serialized buffer containing a standard fingerprint record.</param>
		/// <exception cref="ArgumentNullException">buffer is a <see langword="null"/> reference.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public static NFImpressionType GetImpressionType(byte[] buffer)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");
			GCHandle gch = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return GetImpressionType(gch.AddrOfPinnedObject(), buffer.Length);
			}
			finally
			{
				gch.Free();
			}
		}

		/// <summary>
		/// Gets the pattern class of a fingerprint impression represented by the source standard fingerprint record.
		/// </summary>
		/// <param name="buffer">Serialized buffer containing a standard fingerprint record.</param>
		/// <param name="bufferSize">Size of buffer, in bytes.</param>
		/// <exception cref="ArgumentOutOfRangeException">bufferSize is less than zero.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public static NFPatternClass GetPatternClass(IntPtr buffer, int bufferSize)
		{
			// Same negative-size guard as the other header readers.
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			NFPatternClass value;
			NResult.Check(NFRecordGetPatternClassMem(buffer, new UIntPtr((uint)bufferSize), out value));
			return value;
		}

		/// <summary>
		/// Gets the pattern class of a fingerprint impression represented by the source standard fingerprint record.
		/// </summary>
		/// <param name="buffer">Serialized buffer containing a standard fingerprint record.</param>
		/// <exception cref="ArgumentNullException">buffer is a <see langword="null"/> reference.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public static NFPatternClass GetPatternClass(byte[] buffer)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");
			GCHandle gch = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return GetPatternClass(gch.AddrOfPinnedObject(), buffer.Length);
			}
			finally
			{
				gch.Free();
			}
		}

		/// <summary>
		/// Gets the fingerprint impression quality of the source standard fingerprint record.
		/// </summary>
		/// <param name="buffer">Serialized buffer containing a standard fingerprint record.</param>
		/// <param name="bufferSize">Size of buffer, in bytes.</param>
		/// <exception cref="ArgumentOutOfRangeException">bufferSize is less than zero.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public static byte GetQuality(IntPtr buffer, int bufferSize)
		{
			// Same negative-size guard as the other header readers.
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			byte value;
			NResult.Check(NFRecordGetQualityMem(buffer, new UIntPtr((uint)bufferSize), out value));
			return value;
		}

		/// <summary>
		/// Gets the fingerprint impression quality of the source standard fingerprint record.
		/// </summary>
		/// <param name="buffer">Serialized buffer containing a standard fingerprint record.</param>
		/// <exception cref="ArgumentNullException">buffer is a <see langword="null"/> reference.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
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
		/// Gets the G value of the source standard fingerprint record.
		/// </summary>
		/// <param name="buffer">Serialized buffer containing a standard fingerprint record.</param>
		/// <param name="bufferSize">Size of buffer, in bytes.</param>
		/// <exception cref="ArgumentOutOfRangeException">bufferSize is less than zero.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public static byte GetG(IntPtr buffer, int bufferSize)
		{
			// Same negative-size guard as the other header readers.
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			byte value;
			NResult.Check(NFRecordGetGMem(buffer, new UIntPtr((uint)bufferSize), out value));
			return value;
		}

		/// <summary>
		/// Gets the G value of the source standard fingerprint record.
		/// </summary>
		/// <param name="buffer">Serialized buffer containing a standard fingerprint record.</param>
		/// <exception cref="ArgumentNullException">buffer is a <see langword="null"/> reference.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public static byte GetG(byte[] buffer)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");
			GCHandle gch = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return GetG(gch.AddrOfPinnedObject(), buffer.Length);
			}
			finally
			{
				gch.Free();
			}
		}

		/// <summary>
		/// Gets the CBEFF Product Type of the source standard fingerprint record.
		/// </summary>
		/// <param name="buffer">Serialized buffer containing a standard fingerprint record.</param>
		/// <param name="bufferSize">Size of buffer, in bytes.</param>
		/// <exception cref="ArgumentOutOfRangeException">bufferSize is less than zero.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public static ushort GetCbeffProductType(IntPtr buffer, int bufferSize)
		{
			// Same negative-size guard as the other header readers.
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			ushort value;
			NResult.Check(NFRecordGetCbeffProductTypeMem(buffer, new UIntPtr((uint)bufferSize), out value));
			return value;
		}

		/// <summary>
		/// Gets the CBEFF Product Type of the source standard fingerprint record.
		/// </summary>
		/// <param name="buffer">Serialized buffer containing a standard fingerprint record.</param>
		/// <exception cref="ArgumentNullException">buffer is a <see langword="null"/> reference.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public static ushort GetCbeffProductType(byte[] buffer)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");
			GCHandle gch = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return GetCbeffProductType(gch.AddrOfPinnedObject(), buffer.Length);
			}
			finally
			{
				gch.Free();
			}
		}

		/// <summary>
		/// Creates new instance of the <see cref="NFRecord"/> from the specified native handle.
		/// </summary>
		/// <param name="handle">An IntPtr that represents the native handle to use.</param>
		/// <returns>A <see cref="NFRecord"/> created from a native handle.</returns>
		public static NFRecord FromHandle(IntPtr handle)
		{
			// By default the wrapper takes ownership, so disposing it frees the native record.
			// Pass false when the handle belongs to someone else.
			return FromHandle(handle, true);
		}

		/// <summary>
		/// Creates new instance of the <see cref="NFRecord"/> from the specified native handle and can assign ownership.
		/// </summary>
		/// <param name="handle">An IntPtr that represents the native handle to use.</param>
		/// <param name="ownsHandle">Do new instance owns this handle.</param>
		/// <returns>A <see cref="NFRecord"/> created from a native handle.</returns>
		public static NFRecord FromHandle(IntPtr handle, bool ownsHandle)
		{
			// No check is made that the handle is valid or of the right type; it is wrapped as
			// given.
			return new NFRecord(handle, ownsHandle);
		}

		/// <summary>
		/// Creates new instance of the <see cref="NFRecord"/> from the specified native handle.
		/// </summary>
		/// <param name="handle">An IntPtr that represents the native handle to use.</param>
		/// <param name="ownsHandle">Do new instance owns this handle.</param>
		protected NFRecord(IntPtr handle, bool ownsHandle)
			: base(handle, ownsHandle)
		{
			// The collections are thin views that call into the owner's handle every time. They
			// hold no element copies, so they stay current after native edits such as sort or
			// truncate.
			minutiae = new MinutiaCollection(this);
			minutiaeNeighbors = new MinutiaNeighborsCollection(this);
			cores = new CoreCollection(this);
			deltas = new DeltaCollection(this);
			doubleCores = new DoubleCoreCollection(this);
		}

		/// <summary>
		/// Initializes a new instance of a blank <see cref="NFRecord"/>.
		/// </summary>
		/// <param name="width">Width, in pixels, of the original fingerprint impression.</param>
		/// <param name="height">Height, in pixels, of the original fingerprint impression.</param>
		/// <param name="horzResolution">Horizontal scan resolution, in pixels per inch (ppi).</param>
		/// <param name="vertResolution">Vertical scan resolution, in pixels per inch (ppi).</param>
		public NFRecord(ushort width, ushort height, ushort horzResolution, ushort vertResolution)
			: this(width, height, horzResolution, vertResolution, 0)
		{
		}

		/// <summary>
		/// Initializes a new instance of a blank <see cref="NFRecord"/>.
		/// </summary>
		/// <param name="width">Width, in pixels, of the original fingerprint impression.</param>
		/// <param name="height">Height, in pixels, of the original fingerprint impression.</param>
		/// <param name="horzResolution">Horizontal scan resolution, in pixels per inch (ppi).</param>
		/// <param name="vertResolution">Vertical scan resolution, in pixels per inch (ppi).</param>
		/// <param name="flags">Creation flags.</param>
		public NFRecord(ushort width, ushort height, ushort horzResolution, ushort vertResolution, uint flags)
			: this(Create(width, height, horzResolution, vertResolution, flags), true)
		{
		}

		/// <summary>
		/// Initializes a new instance of a <see cref="NFRecord"/> from a serialized buffer or an uncompressed ANSI/NIST FIR image.
		/// </summary>
		/// <param name="buffer">Memory buffer containing the serialized representation of the standard fingerprint record or an uncompressed ANSI/NIST FIR image.</param>
		/// <param name="bufferLength">Length, in bytes, of the buffer.</param>
		/// <exception cref="ArgumentOutOfRangeException">bufferSize is less than zero.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		public NFRecord(IntPtr buffer, int bufferLength)
			: this(Create(buffer, bufferLength, 0), true)
		{
		}

		/// <summary>
		/// Initializes a new instance of a <see cref="NFRecord"/> from a serialized buffer or an uncompressed ANSI/NIST FIR image.
		/// </summary>
		/// <param name="buffer">Memory buffer containing the serialized representation of the standard fingerprint record or an uncompressed ANSI/NIST FIR image.</param>
		/// <param name="bufferLength">Length, in bytes, of the buffer.</param>
		/// <param name="flags">Creation flags.</param>
		/// <exception cref="ArgumentOutOfRangeException">bufferSize is less than zero.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		public NFRecord(IntPtr buffer, int bufferLength, uint flags)
			: this(Create(buffer, bufferLength, flags), true)
		{
		}

		/// <summary>
		/// Initializes a new instance of a <see cref="NFRecord"/> from a serialized buffer or an uncompressed ANSI/NIST FIR image.
		/// </summary>
		/// <param name="buffer">Memory buffer containing the serialized representation of the standard fingerprint record or an uncompressed ANSI/NIST FIR image.</param>
		/// <param name="bufferLength">Length, in bytes, of the buffer.</param>
		/// <param name="info">Record info.</param>
		/// <exception cref="ArgumentOutOfRangeException">bufferSize is less than zero.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		public NFRecord(IntPtr buffer, int bufferLength, out NFRecordInfo info)
			: this(buffer, bufferLength, 0, out info)
		{
		}

		/// <summary>
		/// Initializes a new instance of a <see cref="NFRecord"/> from a serialized buffer or an uncompressed ANSI/NIST FIR image.
		/// </summary>
		/// <param name="buffer">Memory buffer containing the serialized representation of the standard fingerprint record or an uncompressed ANSI/NIST FIR image.</param>
		/// <param name="bufferLength">Length, in bytes, of the buffer.</param>
		/// <param name="flags">Creation flags.</param>
		/// <param name="info">Record info.</param>
		/// <exception cref="ArgumentOutOfRangeException">bufferSize is less than zero.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		public NFRecord(IntPtr buffer, int bufferLength, uint flags, out NFRecordInfo info)
			: this(Create(buffer, bufferLength, flags, out info), true)
		{
		}

		/// <summary>
		/// Initializes a new instance of a <see cref="NFRecord"/> from a serialized buffer or an uncompressed ANSI/NIST FIR image.
		/// </summary>
		/// <param name="buffer">Memory buffer containing the serialized representation of the standard fingerprint record or an uncompressed ANSI/NIST FIR image.</param>
		/// <exception cref="ArgumentNullException">buffer is a <see langword="null"/> reference.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		public NFRecord(byte[] buffer)
			: this(Create(buffer, 0), true)
		{
		}

		/// <summary>
		/// Initializes a new instance of a <see cref="NFRecord"/> from a serialized buffer or an uncompressed ANSI/NIST FIR image.
		/// </summary>
		/// <param name="buffer">Memory buffer containing the serialized representation of the standard fingerprint record or an uncompressed ANSI/NIST FIR image.</param>
		/// <param name="flags">Creation flags.</param>
		/// <exception cref="ArgumentNullException">buffer is a <see langword="null"/> reference.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		public NFRecord(byte[] buffer, uint flags)
			: this(Create(buffer, flags), true)
		{
		}

		/// <summary>
		/// Initializes a new instance of a <see cref="NFRecord"/> from a serialized buffer or an uncompressed ANSI/NIST FIR image.
		/// </summary>
		/// <param name="buffer">Memory buffer containing the serialized representation of the standard fingerprint record or an uncompressed ANSI/NIST FIR image.</param>
		/// <param name="info">Record info.</param>
		/// <exception cref="ArgumentNullException">buffer is a <see langword="null"/> reference.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		public NFRecord(byte[] buffer, out NFRecordInfo info)
			: this(buffer, 0, out info)
		{
		}

		/// <summary>
		/// Initializes a new instance of a <see cref="NFRecord"/> from a serialized buffer or an uncompressed ANSI/NIST FIR image.
		/// </summary>
		/// <param name="buffer">Memory buffer containing the serialized representation of the standard fingerprint record or an uncompressed ANSI/NIST FIR image.</param>
		/// <param name="flags">Creation flags.</param>
		/// <param name="info">Record info.</param>
		/// <exception cref="ArgumentNullException">buffer is a <see langword="null"/> reference.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		public NFRecord(byte[] buffer, uint flags, out NFRecordInfo info)
			: this(Create(buffer, flags, out info), true)
		{
		}

		/// <summary>Called by NObject.Dispose to release the handle.</summary>
		/// <param name="handle">The native handle to release.</param>
		protected override void FreeHandle(IntPtr handle)
		{
			// Releases the native record. Callers must not use the handle after this, including
			// any copies obtained from FromHandle with ownsHandle false.
			NFRecordFree(handle);
		}

		/// <summary>
		/// Releases the unmanaged resources used by the object and, optionally, releases the managed resources.
		/// </summary>
		/// <param name="disposing"><b>true</b> to release both managed and unmanaged resources; <b>false</b> to release only unmanaged resources.</param>
		protected override void Dispose(bool disposing)
		{
			// The collection references are dropped before the base class frees the handle. After
			// Dispose, Minutiae, Cores and the other collection properties return null instead of
			// views onto a freed handle.
			minutiae = null;
			minutiaeNeighbors = null;
			cores = null;
			deltas = null;
			doubleCores = null;
			// Must stay last so the collections are detached before FreeHandle runs.
			base.Dispose(disposing);
		}

		/// <summary>
		/// Gets the size, in bytes, of the serialized representation of this <see cref="NFRecord"/>.
		/// </summary>
		/// <param name="flags">Size flags.</param>
		/// <returns>Size, in bytes, of the serialized representation.</returns>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public int GetSize(uint flags)
		{
			UIntPtr size;
			NResult.Check(NFRecordGetSize(Handle, flags, out size));
			// Keeps this object reachable until the native call has returned. Without it the
			// finalizer could free the handle while native code is still using it. Every native
			// call in this file follows the same pattern.
			GC.KeepAlive(this);
			// Same 32-bit narrowing of the native size as in GetMaxSize.
			return (int)size.ToUInt32();
		}

		/// <summary>
		/// Gets the size, in bytes, of the serialized representation of this <see cref="NFRecord"/>.
		/// </summary>
		/// <returns>Size, in bytes, of the serialized representation.</returns>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public int GetSize()
		{
			return GetSize(0);
		}

		/// <summary>
		/// Gets the size, in bytes, of the serialized representation of this <see cref="NFRecord"/>.
		/// </summary>
		/// <param name="flags">Size flags.</param>
		/// <returns>Size, in bytes, of the serialized representation.</returns>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		// ReSharper disable InconsistentNaming
		public int GetSizeV1(uint flags)
		{
			UIntPtr size;
			NResult.Check(NFRecordGetSizeV1(Handle, flags, out size));
			GC.KeepAlive(this);
			// Same 32-bit narrowing of the native size as in GetMaxSize.
			return (int)size.ToUInt32();
		}
		// ReSharper restore InconsistentNaming

		/// <summary>
		/// Gets the size, in bytes, of the serialized representation of this <see cref="NFRecord"/>.
		/// </summary>
		/// <returns>Size, in bytes, of the serialized representation.</returns>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		// ReSharper disable InconsistentNaming
		public int GetSizeV1()
		{
			return GetSizeV1(0);
		}
		// ReSharper restore InconsistentNaming

		/// <summary>
		/// Serializes the standard fingerprint record to a memory buffer using the specified save flags.
		/// </summary>
		/// <param name="buffer">Destination memory buffer.</param>
		/// <param name="bufferSize">Size of the supplied memory buffer.</param>
		/// <param name="flags">Save flags.</param>
		/// <returns>Number of bytes actually saved.</returns>
		/// <exception cref="ArgumentOutOfRangeException">bufferSize is less than zero.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		public int Save(IntPtr buffer, int bufferSize, uint flags)
		{
			// Negative sizes are rejected before the uint cast. A null buffer with size 0 is
			// passed straight through to native code.
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			UIntPtr size;
			NResult.Check(NFRecordSaveToMemory(Handle, buffer, new UIntPtr((uint)bufferSize), flags, out size));
			GC.KeepAlive(this);
			// The returned value is the native byte count written, or the count required when no
			// buffer was given.
			return (int)size.ToUInt32();
		}

		/// <summary>
		/// Serializes the standard fingerprint record to a memory buffer using the specified save flags.
		/// </summary>
		/// <param name="buffer">Destination memory buffer. Can be <b>null</b> to query the required size.</param>
		/// <param name="flags">Save flags.</param>
		/// <returns>Number of bytes actually saved.</returns>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		public int Save(byte[] buffer, uint flags)
		{
			// A null array becomes a zero pointer with zero size, which the documented contract
			// uses to query the required size without writing.
			if (buffer == null) return Save(IntPtr.Zero, 0, flags);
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
		/// Serializes the standard fingerprint record to a memory buffer using the specified save flags.
		/// </summary>
		/// <param name="flags">Save flags.</param>
		/// <returns>Buffer containing serialized standard fingerprint record.</returns>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		public byte[] Save(uint flags)
		{
			// Two-pass serialization: the size is computed with the same flags, exactly that many
			// bytes are allocated, and the written count must match. A mismatch throws rather than
			// returning a buffer with garbage or truncated data.
			int size = GetSize(flags);
			byte[] buffer = new byte[size];
			// The check is an exact match, so even a smaller-than-computed write is treated as an
			// error.
			if (Save(buffer, flags) != size) throw new Exception("Packed and calculated size of NFRecord do not match");
			return buffer;
		}

		/// <summary>
		/// Saves the standard fingerprint record to a memory buffer using default save flags.
		/// </summary>
		/// <param name="buffer">Destination memory buffer.</param>
		/// <param name="bufferSize">Size of destination memory buffer.</param>
		/// <returns>Number of bytes actually saved.</returns>
		/// <exception cref="ArgumentOutOfRangeException">bufferSize is less than zero.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		public int Save(IntPtr buffer, int bufferSize)
		{
			return Save(buffer, bufferSize, 0);
		}

		/// <summary>
		/// Saves the standard fingerprint record to a memory buffer using default save flags.
		/// </summary>
		/// <param name="buffer">Destination memory buffer.</param>
		/// <returns>Number of bytes actually saved.</returns>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		public int Save(byte[] buffer)
		{
			return Save(buffer, 0);
		}

		/// <summary>
		/// Saves the standard fingerprint record to a memory buffer using default save flags.
		/// </summary>
		/// <returns>Returns a byte array cotaining serialized standard fingerprint record.</returns>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		public byte[] Save()
		{
			return Save(0);
		}

		/// <summary>
		/// Save the standard fingerprint record to a memory buffer using version 1.2 standard.
		/// </summary>
		/// <param name="buffer">Destination memory buffer.</param>
		/// <param name="bufferSize">Size of the supplied memory buffer.</param>
		/// <param name="flags">Save flags.</param>
		/// <returns>Number of bytes actually saved.</returns>
		/// <exception cref="ArgumentOutOfRangeException">bufferSize is less than zero.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		// ReSharper disable InconsistentNaming
		public int SaveV1(IntPtr buffer, int bufferSize, uint flags)
		{
			// Same negative-size guard and 32-bit narrowing as Save, using the V1 serializer.
			if (bufferSize < 0) throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			UIntPtr size;
			NResult.Check(NFRecordSaveToMemoryV1(Handle, buffer, new UIntPtr((uint)bufferSize), flags, out size));
			GC.KeepAlive(this);
			return (int)size.ToUInt32();
		}
		// ReSharper restore InconsistentNaming

		/// <summary>
		/// Save the standard fingerprint record to a memory buffer using version 1.2 standard and the specified save flags.
		/// </summary>
		/// <param name="buffer">Destination memory buffer. Can be <b>null</b> to query the required size.</param>
		/// <param name="flags">Save flags.</param>
		/// <returns>Number of bytes actually saved.</returns>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		// ReSharper disable InconsistentNaming
		public int SaveV1(byte[] buffer, uint flags)
		{
			// A null array queries the V1 size, as in Save(byte[], uint).
			if (buffer == null) return SaveV1(IntPtr.Zero, 0, flags);
			GCHandle gch = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return SaveV1(gch.AddrOfPinnedObject(), buffer.Length, flags);
			}
			finally
			{
				gch.Free();
			}
		}
		// ReSharper restore InconsistentNaming

		/// <summary>
		/// Serializes the standard fingerprint record to a memory buffer using version 1.2 standard and specified save flags.
		/// </summary>
		/// <param name="flags">Save flags.</param>
		/// <returns>Buffer containing serialized standard fingerprint record.</returns>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		// ReSharper disable InconsistentNaming
		public byte[] SaveV1(uint flags)
		{
			// Same two-pass pattern as Save(uint). GetSizeV1 is paired with SaveV1 here; mixing in
			// the non-V1 size would break the size comparison.
			int size = GetSizeV1(flags);
			byte[] buffer = new byte[size];
			if (SaveV1(buffer, flags) != size) throw new Exception("Packed and calculated size of NFRecord do not match");
			return buffer;
		}
		// ReSharper restore InconsistentNaming

		/// <summary>
		/// Save the standard fingerprint record to a memory buffer using version 1.2 standard and default flags.
		/// </summary>
		/// <param name="buffer">Destination memory buffer.</param>
		/// <param name="bufferSize">Size of destination memory buffer.</param>
		/// <returns>Number of bytes actually saved.</returns>
		/// <exception cref="ArgumentOutOfRangeException">bufferSize is less than zero.</exception>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		// ReSharper disable InconsistentNaming
		public int SaveV1(IntPtr buffer, int bufferSize)
		{
			return SaveV1(buffer, bufferSize, 0);
		}
		// ReSharper restore InconsistentNaming

		/// <summary>
		/// Save the standard fingerprint record to a memory buffer using version 1.2 standard and default flags.
		/// </summary>
		/// <param name="buffer">Destination memory buffer.</param>
		/// <returns>Number of bytes actually saved.</returns>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		// ReSharper disable InconsistentNaming
		public int SaveV1(byte[] buffer)
		{
			return SaveV1(buffer, 0);
		}
		// ReSharper restore InconsistentNaming

		/// <summary>
		/// Save the standard fingerprint record to a memory buffer using version 1.2 standard and default flags.
		/// </summary>
		/// <returns>Returns a byte array cotaining serialized standard fingerprint record.</returns>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		/// <exception cref="NBufferOverflowException">Buffer overflow error.</exception>
		// ReSharper disable InconsistentNaming
		public byte[] SaveV1()
		{
			return SaveV1(0);
		}
		// ReSharper restore InconsistentNaming

		/// <summary>
		/// Sorts the minutiae in the standard fingerprint record, using the specified sort order.
		/// </summary>
		/// <param name="order">Sort order.</param>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public void SortMinutiae(NFMinutiaOrder order)
		{
			// Reorders minutiae natively. It does not bump the collection version counters, so any
			// open minutia enumerator will not detect the reordering.
			NResult.Check(NFRecordSortMinutiae(Handle, order));
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Truncates the number of minutiae in the standard fingerprint record, limited by the specified minimum quality threshold and maximum
		/// <i>(zero for no limit)</i> minutiae count.
		/// </summary>
		/// <param name="threshold">Minimum required minutia quality.</param>
		/// <param name="maxCount">Maximum number of minutiae <i>(zero for no limit)</i>.</param>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public void TruncateMinutiaeByQuality(byte threshold, int maxCount)
		{
			// The native call removes minutiae in place. Indices held from before the call can
			// point at different minutiae or be out of range afterwards.
			NResult.Check(NFRecordTruncateMinutiaeByQuality(Handle, threshold, maxCount));
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Truncates the maximum number of minutiae in the standard fingerprint record <i>(zero for no limit)</i>.
		/// </summary>
		/// <param name="maxCount">Maximum number of minutiae <i>(zero for no limit)</i>.</param>
		/// <exception cref="NotSupportedException">Standard fingerprint record format unsupported.</exception>
		public void TruncateMinutiae(int maxCount)
		{
			// As with TruncateMinutiaeByQuality, the minutia version counter is not bumped here.
			NResult.Check(NFRecordTruncateMinutiae(Handle, maxCount));
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Gets the source image's width, in pixels.
		/// </summary>
		public ushort Width
		{
			get
			{
				ushort value;
				// Each property read goes to native code, so the values are never cached and
				// always reflect the current handle state.
				NResult.Check(NFRecordGetWidth(Handle, out value));
				GC.KeepAlive(this);
				return value;
			}
		}

		/// <summary>
		/// Gets the source image's height, in pixels.
		/// </summary>
		public ushort Height
		{
			get
			{
				ushort value;
				NResult.Check(NFRecordGetHeight(Handle, out value));
				GC.KeepAlive(this);
				return value;
			}
		}

		/// <summary>
		/// Gets the source image's horizontal scan resolution, in pixels per inch <i>(ppi)</i>.
		/// </summary>
		public ushort HorzResolution
		{
			get
			{
				ushort value;
				NResult.Check(NFRecordGetHorzResolution(Handle, out value));
				GC.KeepAlive(this);
				return value;
			}
		}

		/// <summary>
		/// Gets the source image's vertical scan resolution, in pixels per inch <i>(ppi)</i>.
		/// </summary>
		public ushort VertResolution
		{
			get
			{
				ushort value;
				NResult.Check(NFRecordGetVertResolution(Handle, out value));
				GC.KeepAlive(this);
				return value;
			}
		}

		/// <summary>
		/// Gets or sets the finger position value.
		/// </summary>
		public NFPosition Position
		{
			get
			{
				NFPosition value;
				NResult.Check(NFRecordGetPosition(Handle, out value));
				GC.KeepAlive(this);
				return value;
			}

			set
			{
				// Setters pass the value straight to native code. Whether a value is accepted
				// depends only on the NResult code returned.
				NResult.Check(NFRecordSetPosition(Handle, value));
				GC.KeepAlive(this);
			}
		}

		/// <summary>
		/// Gets or sets the impression type value.
		/// </summary>
		public NFImpressionType ImpressionType
		{
			get
			{
				NFImpressionType value;
				NResult.Check(NFRecordGetImpressionType(Handle, out value));
				GC.KeepAlive(this);
				return value;
			}

			set
			{
				NResult.Check(NFRecordSetImpressionType(Handle, value));
				GC.KeepAlive(this);
			}
		}

		/// <summary>
		/// Gets or sets the fingerprint pattern class.
		/// </summary>
		public NFPatternClass PatternClass
		{
			get
			{
				NFPatternClass value;
				NResult.Check(NFRecordGetPatternClass(Handle, out value));
				GC.KeepAlive(this);
				return value;
			}

			set
			{
				NResult.Check(NFRecordSetPatternClass(Handle, value));
				GC.KeepAlive(this);
			}
		}

		/// <summary>
		/// Gets or sets the fingerprint impression quality.
		/// </summary>
		public byte Quality
		{
			get
			{
				byte value;
				NResult.Check(NFRecordGetQuality(Handle, out value));
				GC.KeepAlive(this);
				return value;
			}

			set
			{
				NResult.Check(NFRecordSetQuality(Handle, value));
				GC.KeepAlive(this);
			}
		}

		/// <summary>
		/// Gets or sets the G value of the standard fingerprint record object.
		/// </summary>
		public byte G
		{
			get
			{
				byte value;
				NResult.Check(NFRecordGetG(Handle, out value));
				GC.KeepAlive(this);
				return value;
			}

			set
			{
				NResult.Check(NFRecordSetG(Handle, value));
				GC.KeepAlive(this);
			}
		}

		/// <summary>
		/// Gets or sets CBEFF Product Type.
		/// </summary>
		public ushort CbeffProductType
		{
			get
			{
				ushort value;
				NResult.Check(NFRecordGetCbeffProductType(Handle, out value));
				GC.KeepAlive(this);
				return value;
			}

			set
			{
				NResult.Check(NFRecordSetCbeffProductType(Handle, value));
				GC.KeepAlive(this);
			}
		}

		/// <summary>
		/// Gets or sets the type of neighbor ridge counts stored in the standard fingerprint record.
		/// </summary>
		public NFRidgeCountsType RidgeCountsType
		{
			get
			{
				NFRidgeCountsType value;
				NResult.Check(NFRecordGetRidgeCountsType(Handle, out value));
				GC.KeepAlive(this);
				return value;
			}

			set
			{
				// Changing this native setting can change the output of GetSize and Save.
				NResult.Check(NFRecordSetRidgeCountsType(Handle, value));
				GC.KeepAlive(this);
			}
		}

		/// <summary>
		/// Gets or sets the fingerprint record minutia format.
		/// </summary>
		public NFMinutiaFormat MinutiaFormat
		{
			get
			{
				NFMinutiaFormat value;
				NResult.Check(NFRecordGetMinutiaFormat(Handle, out value));
				GC.KeepAlive(this);
				return value;
			}

			set
			{
				// Changing this native setting can change the output of GetSize and Save.
				NResult.Check(NFRecordSetMinutiaFormat(Handle, value));
				GC.KeepAlive(this);
			}
		}

		/// <summary>
		/// Gets all minutiae of the record.
		/// </summary>
		/// <value>Minutiae of the record.</value>
		public MinutiaCollection Minutiae
		{
			// Returns null after Dispose, because Dispose clears the field.
			get { return minutiae; }
		}

		/// <summary>
		/// Gets the minutia neighbors of the record.
		/// </summary>
		/// <value>Minutia neighbors of the record.</value>
		public MinutiaNeighborsCollection MinutiaeNeighbors
		{
			// Returns null after Dispose, because Dispose clears the field.
			get { return minutiaeNeighbors; }
		}

		/// <summary>
		/// Gets all cores of the record.
		/// </summary>
		/// <value>Cores of the record.</value>
		public CoreCollection Cores
		{
			get { return cores; }
		}

		/// <summary>
		/// Gets all deltas of the record.
		/// </summary>
		/// <value>Deltas of the record.</value>
		public DeltaCollection Deltas
		{
			get { return deltas; }
		}

		/// <summary>
		/// Gets all double cores of the record.
		/// </summary>
		/// <value>Double cores of the record.</value>
		public DoubleCoreCollection DoubleCores
		{
			get { return doubleCores; }
		}

		/// <summary>
		/// Creates a new object that is a copy of the current instance.
		/// </summary>
		/// <returns>A new object that is a copy of this instance.</returns>
		public object Clone()
		{
			IntPtr clonedHandle;
			// The native library makes an independent copy. The new wrapper owns the cloned
			// handle, so disposing either record leaves the other intact.
			NResult.Check(NFRecordClone(Handle, out clonedHandle));
			GC.KeepAlive(this);
			// The result is always a plain NFRecord, even when this instance is of a derived type.
			return new NFRecord(clonedHandle, true);
		}

		/// <summary>Represents the collection of minutiae.</summary>
		public sealed class MinutiaCollection : MarshalByRefObject, IList, ICollection, IEnumerable
		{
			[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetMinutiaCount")]
			private static extern int NFRecordGetMinutiaCount(IntPtr hRecord, out int value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetMinutia")]
			private static extern int NFRecordGetMinutia(IntPtr hRecord, int index, out NFMinutia value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordSetMinutia")]
			private static extern int NFRecordSetMinutia(IntPtr hRecord, int index, [In] ref NFMinutia value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetMinutiae")]
			private static extern int NFRecordGetMinutiae(IntPtr hRecord, IntPtr arMinutiae);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetMinutiaCapacity")]
			private static extern int NFRecordGetMinutiaCapacity(IntPtr hRecord, out int value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordSetMinutiaCapacity")]
			private static extern int NFRecordSetMinutiaCapacity(IntPtr hRecord, int value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordAddMinutia")]
			private static extern int NFRecordAddMinutia(IntPtr hRecord, [In] ref NFMinutia value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordInsertMinutia")]
			private static extern int NFRecordInsertMinutia(IntPtr hRecord, int index, [In] ref NFMinutia value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordRemoveMinutia")]
			private static extern int NFRecordRemoveMinutia(IntPtr hRecord, int index);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordClearMinutiae")]
			private static extern int NFRecordClearMinutiae(IntPtr hRecord);

			private NFRecord owner;
			/// <summary>
			/// Internal rather than private so MinutiaNeighborsCollection can bump it and
			/// invalidate both enumerators when a neighbor changes.
			/// </summary>
			internal int version;

			internal MinutiaCollection(NFRecord owner)
			{
				this.owner = owner;
			}

			#region IList implementation

			void IList.Insert(int index, object value)
			{
				// A value that is not an NFMinutia throws InvalidCastException from the unboxing
				// cast.
				Insert(index, (NFMinutia)value);
			}

			int IList.Add(object value)
			{
				return Add((NFMinutia)value);
			}

			#endregion

			#region IList explicit implementation

			void IList.Remove(object value)
			{
				// Not supported, because value search over native structs is not provided; the
				// same applies to Contains and IndexOf below.
				throw new NotSupportedException();
			}

			bool IList.Contains(object value)
			{
				throw new NotSupportedException();
			}

			int IList.IndexOf(object value)
			{
				throw new NotSupportedException();
			}

			#endregion

			#region ICollection explicit implementation

			void ICollection.CopyTo(Array array, int index)
			{
				// Only an NFMinutia[] is accepted; any other array type fails the cast.
				CopyTo((NFMinutia[])array, index);
			}

			#endregion

			#region IList implementation

			/// <summary>
			/// Inserts the specified <i>value</i> to the collection at the specified <i>index</i>.
			/// </summary>
			/// <param name="index">The zero-based index of where the value should be inserted.</param>
			/// <param name="value">The <see cref="NFMinutia"/> to insert.</param>
			public void Insert(int index, NFMinutia value)
			{
				// Index validation is left to native code; an out-of-range index surfaces as the
				// exception from NResult.Check.
				NResult.Check(NFRecordInsertMinutia(owner.Handle, index, ref value));
				GC.KeepAlive(owner);
				// unchecked lets the counter wrap at int.MaxValue instead of throwing in checked
				// builds. Only inequality with an enumerator's snapshot matters, so wrapping is
				// harmless.
				unchecked
				{
					version++;
				}
			}

			/// <summary>
			/// Adds the specified <i>value</i> to the collection.
			/// </summary>
			/// <param name="value">The <see cref="NFMinutia"/> to add.</param>
			/// <returns>Index where the value was added.</returns>
			public int Add(NFMinutia value)
			{
				NResult.Check(NFRecordAddMinutia(owner.Handle, ref value));
				GC.KeepAlive(owner);
				unchecked
				{
					version++;
				}
				// Assumes native Add appends at the end. The count is read again after the call,
				// so this costs a second native call.
				return Count - 1;
			}

			#endregion

			#region ICollection detailed implementation

			/// <summary>
			/// Copies the entire collection to a compatible one-dimensional <see cref="Array"/>, starting at the specified <i>index</i> of the
			/// target array.
			/// </summary>
			/// <param name="array">The one-dimensional <see cref="Array"/> that is the destination of the values copied from collection. The
			/// <see cref="Array"/> must have zero-based indexing..</param>
			/// <param name="index">The zero-based index in array at which copying begins.</param>
			/// <exception cref="ArgumentNullException"><paramref name="array"/> is a <see langword="null"/> reference.</exception>
			/// <exception cref="ArgumentException"><paramref name="index"/> + Count is greater than length of the array.</exception>
			public void CopyTo(NFMinutia[] array, int index)
			{
				if (array == null) throw new ArgumentNullException("array");
				// The bounds test makes sure native code, which writes all Count elements, stays
				// inside the array. For example, index 2 with 5 minutiae needs a Length of at
				// least 7. Count is read once here and again natively, so a concurrent change in
				// between is not guarded.
				if (index + Count > array.Length)
					throw new ArgumentException("index plus Count is greater than length of the array");
				GCHandle gch = GCHandle.Alloc(array, GCHandleType.Pinned);
				try
				{
					// The destination is the pinned base address plus index times the marshalled
					// struct size. The arithmetic is done in long so that large offsets do not
					// overflow int on 64-bit. It relies on the managed array layout matching the
					// marshalled layout.
					NResult.Check(NFRecordGetMinutiae(owner.Handle,
						new IntPtr((long)gch.AddrOfPinnedObject() + (long)index * Marshal.SizeOf(typeof(NFMinutia)))));
					GC.KeepAlive(owner);
				}
				finally
				{
					gch.Free();
				}
			}

			#endregion

			/// <summary>
			/// Gets or sets the capacity of the collection.
			/// </summary>
			/// <value>The capacity of the collection.</value>
			public int Capacity
			{
				get
				{
					int value;
					NResult.Check(NFRecordGetMinutiaCapacity(owner.Handle, out value));
					GC.KeepAlive(owner);
					return value;
				}

				set
				{
					// Capacity only preallocates native storage. Changing it does not bump the
					// version, so open enumerators stay valid.
					NResult.Check(NFRecordSetMinutiaCapacity(owner.Handle, value));
					GC.KeepAlive(owner);
				}
			}

			#region ICollection explicit implementation

			bool ICollection.IsSynchronized
			{
				get { return false; }
			}

			object ICollection.SyncRoot
			{
				// Returns the collection itself. Nothing in this class locks on it; it exists only
				// to satisfy ICollection.
				get { return this; }
			}

			#endregion

			#region IList detailed implementation

			/// <summary>
			/// Gets or sets the element at the specified <i>index</i>.
			/// </summary>
			public NFMinutia this[int index]
			{
				get
				{
					NFMinutia value;
					NResult.Check(NFRecordGetMinutia(owner.Handle, index, out value));
					GC.KeepAlive(owner);
					return value;
				}

				set
				{
					// Assigning through the indexer is the only way to persist edits to an element
					// read earlier, because elements are returned by value.
					NResult.Check(NFRecordSetMinutia(owner.Handle, index, ref value));
					GC.KeepAlive(owner);
					unchecked
					{
						version++;
					}
				}
			}

			bool IList.IsReadOnly
			{
				get { return false; }
			}

			object IList.this[int index]
			{
				get
				{
					return this[index];
				}

				set
				{
					// A value that is not an NFMinutia throws on the cast before anything reaches
					// native code.
					this[index] = (NFMinutia)value;
				}
			}

			/// <summary>
			/// Removes the element at the specified index of the collection.
			/// </summary>
			/// <param name="index">The zero-based index of the element to remove.</param>
			public void RemoveAt(int index)
			{
				// Removal shifts later minutiae down by one, so stored indices past this one
				// become off by one.
				NResult.Check(NFRecordRemoveMinutia(owner.Handle, index));
				GC.KeepAlive(owner);
				unchecked
				{
					version++;
				}
			}

			#endregion

			/// <summary>
			/// Removes all elements from the collection.
			/// </summary>
			public void Clear()
			{
				NResult.Check(NFRecordClearMinutiae(owner.Handle));
				GC.KeepAlive(owner);
				unchecked
				{
					version++;
				}
			}

			bool IList.IsFixedSize
			{
				get { return false; }
			}

			/// <summary>
			/// Gets the number of elements contained in the collection.
			/// </summary>
			/// <value>The number of elements contained in the collection.</value>
			public int Count
			{
				get
				{
					int value;
					// Queried natively each time, so loops that test Count on every pass make one
					// native call per iteration.
					NResult.Check(NFRecordGetMinutiaCount(owner.Handle, out value));
					GC.KeepAlive(owner);
					return value;
				}
			}

			#region IEnumerable implementation

			/// <summary>
			/// Returns an enumerator that can iterate through a collection.
			/// </summary>
			/// <returns>An <see cref="IEnumerator"/> for the entire collection.</returns>
			public IEnumerator GetEnumerator()
			{
				return new MinutiaCollectionEnumerator(this);
			}

			#endregion

			/// <summary>
			/// Snapshot enumerator: it records the count and version at creation and throws as soon
			/// as any mutation through this wrapper bumps the version.
			/// </summary>
			[Serializable]
			private sealed class MinutiaCollectionEnumerator : IEnumerator
			{
				private MinutiaCollection collection;
				/// <summary>
				/// -1 means "before the first element"; reaching count means "past the end", and
				/// both states make Current throw.
				/// </summary>
				private int index = -1;
				private int count;
				private NFMinutia current;
				private int version;

				public MinutiaCollectionEnumerator(MinutiaCollection collection)
				{
					this.collection = collection;
					count = collection.Count;
					version = collection.version;
				}

				public void Reset()
				{
					// Resetting is refused once the collection has changed, matching MoveNext; the
					// snapshotted count would no longer be valid.
					if (collection.version != version) throw new InvalidOperationException();
					index = -1;
				}

				public object Current
				{
					get
					{
						// Before the first MoveNext or after the end, Current throws instead of
						// returning a stale value.
						if (index == -1 || index == count) throw new InvalidOperationException();
						return current;
					}
				}

				public bool MoveNext()
				{
					if (collection.version != version) throw new InvalidOperationException();
					// Once past the end, index stays at count, so extra MoveNext calls keep
					// returning false rather than running off the end.
					if (index != count) index++;
					if (index != count)
					{
						// Each step is a fresh native read by index. Version checks catch changes
						// made through this wrapper, but not native-side edits such as
						// SortMinutiae.
						current = collection[index];
						return true;
					}
					return false;
				}
			}
		}

		/// <summary>Represents the collection of minutia neighbors.</summary>
		public sealed class MinutiaNeighborsCollection : MarshalByRefObject, IList, ICollection, IEnumerable
		{
			[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetMinutiaNeighborCount")]
			private static extern int NFRecordGetMinutiaNeighborCount(IntPtr hRecord, int minutiaIndex, out int value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetMinutiaNeighbor")]
			private static extern int NFRecordGetMinutiaNeighbor(IntPtr hRecord, int minutiaIndex, int index,
				out NFMinutiaNeighbor value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordSetMinutiaNeighbor")]
			private static extern int NFRecordSetMinutiaNeighbor(IntPtr hRecord, int minutiaIndex, int index,
				[In] ref NFMinutiaNeighbor value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetMinutiaNeighbors")]
			private static extern int NFRecordGetMinutiaNeighbors(IntPtr hRecord, int minutiaIndex,
				IntPtr arMinutiaNeighbors);

			private NFRecord owner;

			internal MinutiaNeighborsCollection(NFRecord owner)
			{
				this.owner = owner;
			}

			/// <summary>
			/// Gets the number of minutia neighbors.
			/// </summary>
			/// <param name="minutiaIndex">Index of the minutia.</param>
			/// <returns>Number of neighbor minutiae.</returns>
			public int GetCount(int minutiaIndex)
			{
				int value;
				NResult.Check(NFRecordGetMinutiaNeighborCount(owner.Handle, minutiaIndex, out value));
				GC.KeepAlive(owner);
				return value;
			}

			/// <summary>
			/// Gets the element at the specified index of minutia at the specified index.
			/// </summary>
			/// <param name="minutiaIndex">Index of minutia.</param>
			/// <param name="index">The zero-based index of the element to get.</param>
			/// <returns>An element at the specified <i>index</i> of minutia at the specified index.</returns>
			/// <exception cref="IndexOutOfRangeException"><paramref name="index"/> is less than zero or greater or equal to the amount of neighbors.</exception>
			public NFMinutiaNeighbor this[int minutiaIndex, int index]
			{
				get
				{
					NFMinutiaNeighbor value;
					NResult.Check(NFRecordGetMinutiaNeighbor(owner.Handle, minutiaIndex, index, out value));
					GC.KeepAlive(owner);
					return value;
				}

				set
				{
					NResult.Check(NFRecordSetMinutiaNeighbor(owner.Handle, minutiaIndex, index, ref value));
					GC.KeepAlive(owner);
					unchecked
					{
						// Bumps the minutiae version, not a separate counter. That invalidates
						// minutia and neighbor enumerators alike, because neighbors belong to the
						// minutiae.
						owner.minutiae.version++;
					}
				}
			}

			/// <summary>
			/// Gets an array of all neighbors of the minutiae at the specified index.
			/// </summary>
			/// <param name="minutiaIndex">Index of minutia.</param>
			/// <returns>An array of elements representing all neighbors of the minutia.</returns>
			/// <exception cref="IndexOutOfRangeException"><paramref name="minutiaIndex"/> is less than zero or greater
			/// than or equal to the collection count.</exception>
			public NFMinutiaNeighbor[] this[int minutiaIndex]
			{
				get
				{
					// The array is sized from a separate count query before the native fill. A
					// minutia with no neighbors gives an empty array.
					NFMinutiaNeighbor[] value = new NFMinutiaNeighbor[GetCount(minutiaIndex)];
					// Pinned so native code can write the neighbors straight into the managed
					// array.
					GCHandle gch = GCHandle.Alloc(value, GCHandleType.Pinned);
					try
					{
						NResult.Check(NFRecordGetMinutiaNeighbors(owner.Handle, minutiaIndex, gch.AddrOfPinnedObject()));
						GC.KeepAlive(owner);
						return value;
					}
					finally
					{
						gch.Free();
					}
				}
			}

			#region IList implementation

			bool IList.IsReadOnly
			{
				// Reports read-only to IList users, even though the typed two-index indexer can
				// write.
				get { return true; }
			}

			object IList.this[int index]
			{
				get
				{
					// Resolves to the typed one-argument indexer and returns a newly allocated
					// NFMinutiaNeighbor[].
					return this[index];
				}

				set
				{
					throw new NotSupportedException();
				}
			}

			void IList.RemoveAt(int index)
			{
				throw new NotSupportedException();
			}

			void IList.Insert(int index, object value)
			{
				throw new NotSupportedException();
			}

			void IList.Remove(object value)
			{
				throw new NotSupportedException();
			}

			bool IList.Contains(object value)
			{
				throw new NotSupportedException();
			}

			void IList.Clear()
			{
				throw new NotSupportedException();
			}

			int IList.IndexOf(object value)
			{
				throw new NotSupportedException();
			}

			int IList.Add(object value)
			{
				throw new NotSupportedException();
			}

			bool IList.IsFixedSize
			{
				get { return true; }
			}

			#endregion

			#region ICollection implementation

			bool ICollection.IsSynchronized
			{
				get { return false; }
			}

			/// <summary>
			/// Gets the number of elements contained in the collection.
			/// </summary>
			/// <value>
			/// The number of elements contained in the collection.
			/// </value>
			public int Count
			{
				// There is one neighbor list per minutia, so the count is the minutia count, not
				// the total number of neighbors.
				get { return owner.minutiae.Count; }
			}

			void ICollection.CopyTo(Array array, int index)
			{
				throw new NotSupportedException();
			}

			object ICollection.SyncRoot
			{
				get { return this; }
			}

			#endregion

			#region IEnumerable implementation

			/// <summary>
			/// Returns an enumerator that can iterate through a collection.
			/// </summary>
			/// <returns>An <see cref="IEnumerator"/> for the entire collection.</returns>
			public IEnumerator GetEnumerator()
			{
				return new MinutiaNeighborsCollectionEnumerator(this);
			}

			#endregion

			/// <summary>
			/// Same snapshot rules as MinutiaCollectionEnumerator, but keyed to the minutiae
			/// version, since that is what neighbor edits bump.
			/// </summary>
			[Serializable]
			private sealed class MinutiaNeighborsCollectionEnumerator : IEnumerator
			{
				private MinutiaNeighborsCollection collection;
				private int index = -1;
				private int count;
				private NFMinutiaNeighbor[] current;
				private int version;

				public MinutiaNeighborsCollectionEnumerator(MinutiaNeighborsCollection collection)
				{
					this.collection = collection;
					count = collection.Count;
					version = collection.owner.minutiae.version;
				}

				public void Reset()
				{
					if (collection.owner.minutiae.version != version) throw new InvalidOperationException();
					index = -1;
				}

				public object Current
				{
					get
					{
						if (index == -1 || index == count) throw new InvalidOperationException();
						return current;
					}
				}

				public bool MoveNext()
				{
					if (collection.owner.minutiae.version != version) throw new InvalidOperationException();
					if (index != count) index++;
					if (index != count)
					{
						// Each step allocates and fills a new neighbor array for the next minutia.
						current = collection[index];
						return true;
					}
					return false;
				}
			}
		}

		/// <summary>Represents the collection of cores.</summary>
		public sealed class CoreCollection : MarshalByRefObject, IList, ICollection, IEnumerable
		{
			[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetCoreCount")]
			private static extern int NFRecordGetCoreCount(IntPtr hRecord, out int value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetCore")]
			private static extern int NFRecordGetCore(IntPtr hRecord, int index, out NFCore value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordSetCore")]
			private static extern int NFRecordSetCore(IntPtr hRecord, int index, [In] ref NFCore value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetCores")]
			private static extern int NFRecordGetCores(IntPtr hRecord, IntPtr arCores);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetCoreCapacity")]
			private static extern int NFRecordGetCoreCapacity(IntPtr hRecord, out int value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordSetCoreCapacity")]
			private static extern int NFRecordSetCoreCapacity(IntPtr hRecord, int value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordAddCore")]
			private static extern int NFRecordAddCore(IntPtr hRecord, [In] ref NFCore value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordInsertCore")]
			private static extern int NFRecordInsertCore(IntPtr hRecord, int index, [In] ref NFCore value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordRemoveCore")]
			private static extern int NFRecordRemoveCore(IntPtr hRecord, int index);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordClearCores")]
			private static extern int NFRecordClearCores(IntPtr hRecord);

			private NFRecord owner;
			/// <summary>
			/// Private, unlike MinutiaCollection.version, because nothing outside this class
			/// invalidates core enumerators.
			/// </summary>
			private int version;

			internal CoreCollection(NFRecord owner)
			{
				this.owner = owner;
			}

			#region IList implementation

			void IList.Insert(int index, object value)
			{
				Insert(index, (NFCore)value);
			}

			int IList.Add(object value)
			{
				return Add((NFCore)value);
			}

			#endregion

			#region IList explicit implementation

			void IList.Remove(object value)
			{
				throw new NotSupportedException();
			}

			bool IList.Contains(object value)
			{
				throw new NotSupportedException();
			}

			int IList.IndexOf(object value)
			{
				throw new NotSupportedException();
			}

			#endregion

			#region ICollection explicit implementation

			void ICollection.CopyTo(Array array, int index)
			{
				CopyTo((NFCore[])array, index);
			}

			#endregion

			#region IList implementation

			/// <summary>
			/// Inserts the specified <i>value</i> to the collection at the specified <i>index</i>.
			/// </summary>
			/// <param name="index">The zero-based index of where the value should be inserted.</param>
			/// <param name="value">The <see cref="NFCore"/> to insert.</param>
			public void Insert(int index, NFCore value)
			{
				NResult.Check(NFRecordInsertCore(owner.Handle, index, ref value));
				GC.KeepAlive(owner);
				// unchecked lets the counter wrap without throwing; only inequality with an
				// enumerator snapshot is tested.
				unchecked
				{
					version++;
				}
			}

			/// <summary>
			/// Adds the specified <i>value</i> to the collection.
			/// </summary>
			/// <param name="value">The <see cref="NFCore"/> to add.</param>
			/// <returns>Index where the value was added.</returns>
			public int Add(NFCore value)
			{
				NResult.Check(NFRecordAddCore(owner.Handle, ref value));
				GC.KeepAlive(owner);
				unchecked
				{
					version++;
				}
				// Assumes native Add appends at the end, and reads the count again to get the new
				// index.
				return Count - 1;
			}

			#endregion

			#region ICollection detailed implementation

			/// <summary>
			/// Copies the entire collection to a compatible one-dimensional <see cref="Array"/>, starting at the specified <i>index</i> of the
			/// target array.
			/// </summary>
			/// <param name="array">The one-dimensional <see cref="Array"/> that is the destination of the values copied from collection. The
			/// <see cref="Array"/> must have zero-based indexing..</param>
			/// <param name="index">The zero-based index in array at which copying begins.</param>
			/// <exception cref="ArgumentNullException"><paramref name="array"/> is a <see langword="null"/> reference.</exception>
			/// <exception cref="ArgumentException"><paramref name="index"/> + Count is greater than length of the array.</exception>
			public void CopyTo(NFCore[] array, int index)
			{
				if (array == null) throw new ArgumentNullException("array");
				// The array must hold Count elements starting at index, because native code writes
				// them all.
				if (index + Count > array.Length)
					throw new ArgumentException("index plus Count is greater than length of the array");
				GCHandle gch = GCHandle.Alloc(array, GCHandleType.Pinned);
				try
				{
					// The offset is computed in long from the marshalled NFCore size, so it
					// matches the layout native code writes.
					NResult.Check(NFRecordGetCores(owner.Handle,
						new IntPtr((long)gch.AddrOfPinnedObject() + (long)index * Marshal.SizeOf(typeof(NFCore)))));
					GC.KeepAlive(owner);
				}
				finally
				{
					gch.Free();
				}
			}

			#endregion

			/// <summary>
			/// Gets or sets the capacity of the collection.
			/// </summary>
			/// <value>The capacity of the collection.</value>
			public int Capacity
			{
				get
				{
					int value;
					NResult.Check(NFRecordGetCoreCapacity(owner.Handle, out value));
					GC.KeepAlive(owner);
					return value;
				}

				set
				{
					// Capacity changes do not bump the version, so open enumerators stay valid.
					NResult.Check(NFRecordSetCoreCapacity(owner.Handle, value));
					GC.KeepAlive(owner);
				}
			}

			#region ICollection explicit implementation

			bool ICollection.IsSynchronized
			{
				get { return false; }
			}

			object ICollection.SyncRoot
			{
				get { return this; }
			}

			#endregion

			#region IList detailed implementation

			/// <summary>
			/// Gets or sets the element at the specified <i>index</i>.
			/// </summary>
			public NFCore this[int index]
			{
				get
				{
					NFCore value;
					NResult.Check(NFRecordGetCore(owner.Handle, index, out value));
					GC.KeepAlive(owner);
					return value;
				}

				set
				{
					NResult.Check(NFRecordSetCore(owner.Handle, index, ref value));
					GC.KeepAlive(owner);
					unchecked
					{
						version++;
					}
				}
			}

			bool IList.IsReadOnly
			{
				get { return false; }
			}

			object IList.this[int index]
			{
				get
				{
					return this[index];
				}

				set
				{
					this[index] = (NFCore)value;
				}
			}

			/// <summary>
			/// Removes the element at the specified index of the collection.
			/// </summary>
			/// <param name="index">The zero-based index of the element to remove.</param>
			public void RemoveAt(int index)
			{
				NResult.Check(NFRecordRemoveCore(owner.Handle, index));
				GC.KeepAlive(owner);
				unchecked
				{
					version++;
				}
			}

			#endregion

			/// <summary>
			/// Removes all elements from the collection.
			/// </summary>
			public void Clear()
			{
				NResult.Check(NFRecordClearCores(owner.Handle));
				GC.KeepAlive(owner);
				unchecked
				{
					version++;
				}
			}

			bool IList.IsFixedSize
			{
				get { return false; }
			}

			/// <summary>
			/// Gets the number of elements contained in the collection.
			/// </summary>
			/// <value>The number of elements contained in the collection.</value>
			public int Count
			{
				get
				{
					int value;
					NResult.Check(NFRecordGetCoreCount(owner.Handle, out value));
					GC.KeepAlive(owner);
					return value;
				}
			}

			#region IEnumerable implementation

			/// <summary>
			/// Returns an enumerator that can iterate through a collection.
			/// </summary>
			/// <returns>An <see cref="IEnumerator"/> for the entire collection.</returns>
			public IEnumerator GetEnumerator()
			{
				return new CoreCollectionEnumerator(this);
			}

			#endregion

			/// <summary>
			/// Snapshot enumerator: any Add, Insert, RemoveAt, Clear or set through this collection
			/// makes the next MoveNext or Reset throw.
			/// </summary>
			[Serializable]
			private sealed class CoreCollectionEnumerator : IEnumerator
			{
				private CoreCollection collection;
				private int index = -1;
				private int count;
				private NFCore current;
				private int version;

				public CoreCollectionEnumerator(CoreCollection collection)
				{
					this.collection = collection;
					count = collection.Count;
					version = collection.version;
				}

				public void Reset()
				{
					if (collection.version != version) throw new InvalidOperationException();
					index = -1;
				}

				public object Current
				{
					get
					{
						if (index == -1 || index == count) throw new InvalidOperationException();
						return current;
					}
				}

				public bool MoveNext()
				{
					if (collection.version != version) throw new InvalidOperationException();
					// The index stops at count, so MoveNext keeps returning false after the end.
					if (index != count) index++;
					if (index != count)
					{
						current = collection[index];
						return true;
					}
					return false;
				}
			}
		}

		/// <summary>Represents the collection of deltas.</summary>
		public sealed class DeltaCollection : MarshalByRefObject, IList, ICollection, IEnumerable
		{
			[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetDeltaCount")]
			private static extern int NFRecordGetDeltaCount(IntPtr hRecord, out int value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetDelta")]
			private static extern int NFRecordGetDelta(IntPtr hRecord, int index, out NFDelta value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordSetDelta")]
			private static extern int NFRecordSetDelta(IntPtr hRecord, int index, [In] ref NFDelta value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetDeltas")]
			private static extern int NFRecordGetDeltas(IntPtr hRecord, IntPtr arDeltas);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetDeltaCapacity")]
			private static extern int NFRecordGetDeltaCapacity(IntPtr hRecord, out int pValue);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordSetDeltaCapacity")]
			private static extern int NFRecordSetDeltaCapacity(IntPtr hRecord, int value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordAddDelta")]
			private static extern int NFRecordAddDelta(IntPtr hRecord, [In] ref NFDelta value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordInsertDelta")]
			private static extern int NFRecordInsertDelta(IntPtr hRecord, int index, [In] ref NFDelta value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordRemoveDelta")]
			private static extern int NFRecordRemoveDelta(IntPtr hRecord, int index);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordClearDeltas")]
			private static extern int NFRecordClearDeltas(IntPtr hRecord);

			private NFRecord owner;
			private int version;

			internal DeltaCollection(NFRecord owner)
			{
				this.owner = owner;
			}

			#region IList implementation

			void IList.Insert(int index, object value)
			{
				Insert(index, (NFDelta)value);
			}

			int IList.Add(object value)
			{
				return Add((NFDelta)value);
			}

			#endregion

			#region IList explicit implementation

			void IList.Remove(object value)
			{
				throw new NotSupportedException();
			}

			bool IList.Contains(object value)
			{
				throw new NotSupportedException();
			}

			int IList.IndexOf(object value)
			{
				throw new NotSupportedException();
			}

			#endregion

			#region ICollection explicit implementation

			void ICollection.CopyTo(Array array, int index)
			{
				CopyTo((NFDelta[])array, index);
			}

			#endregion

			#region IList implementation

			/// <summary>
			/// Inserts the specified <i>value</i> to the collection at the specified <i>index</i>.
			/// </summary>
			/// <param name="index">The zero-based index of where the value should be inserted.</param>
			/// <param name="value">The <see cref="NFDelta"/> to insert.</param>
			public void Insert(int index, NFDelta value)
			{
				NResult.Check(NFRecordInsertDelta(owner.Handle, index, ref value));
				GC.KeepAlive(owner);
				// unchecked lets the counter wrap without throwing; only inequality with an
				// enumerator snapshot is tested.
				unchecked
				{
					version++;
				}
			}

			/// <summary>
			/// Adds the specified <i>value</i> to the collection.
			/// </summary>
			/// <param name="value">The <see cref="NFDelta"/> to add.</param>
			/// <returns>Index where the value was added.</returns>
			public int Add(NFDelta value)
			{
				NResult.Check(NFRecordAddDelta(owner.Handle, ref value));
				GC.KeepAlive(owner);
				unchecked
				{
					version++;
				}
				// Assumes native Add appends at the end.
				return Count - 1;
			}

			#endregion

			#region ICollection detailed implementation

			/// <summary>
			/// Copies the entire collection to a compatible one-dimensional <see cref="Array"/>, starting at the specified <i>index</i> of the
			/// target array.
			/// </summary>
			/// <param name="array">The one-dimensional <see cref="Array"/> that is the destination of the values copied from collection. The
			/// <see cref="Array"/> must have zero-based indexing..</param>
			/// <param name="index">The zero-based index in array at which copying begins.</param>
			/// <exception cref="ArgumentNullException"><paramref name="array"/> is a <see langword="null"/> reference.</exception>
			/// <exception cref="ArgumentException"><paramref name="index"/> + Count is greater than length of the array.</exception>
			public void CopyTo(NFDelta[] array, int index)
			{
				if (array == null) throw new ArgumentNullException("array");
				// The array must hold Count elements starting at index, because native code writes
				// them all.
				if (index + Count > array.Length)
					throw new ArgumentException("index plus Count is greater than length of the array");
				GCHandle gch = GCHandle.Alloc(array, GCHandleType.Pinned);
				try
				{
					// The offset is computed in long from the marshalled NFDelta size.
					NResult.Check(NFRecordGetDeltas(owner.Handle,
						new IntPtr((long)gch.AddrOfPinnedObject() + (long)index * Marshal.SizeOf(typeof(NFDelta)))));
					GC.KeepAlive(owner);
				}
				finally
				{
					gch.Free();
				}
			}

			#endregion

			/// <summary>
			/// Gets or sets the capacity of the collection.
			/// </summary>
			/// <value>The capacity of the collection.</value>
			public int Capacity
			{
				get
				{
					int value;
					NResult.Check(NFRecordGetDeltaCapacity(owner.Handle, out value));
					GC.KeepAlive(owner);
					return value;
				}

				set
				{
					NResult.Check(NFRecordSetDeltaCapacity(owner.Handle, value));
					GC.KeepAlive(owner);
				}
			}

			#region ICollection explicit implementation

			bool ICollection.IsSynchronized
			{
				get { return false; }
			}

			object ICollection.SyncRoot
			{
				get { return this; }
			}

			#endregion

			#region IList detailed implementation

			/// <summary>
			/// Gets or sets the element at the specified <i>index</i>.
			/// </summary>
			public NFDelta this[int index]
			{
				get
				{
					NFDelta value;
					NResult.Check(NFRecordGetDelta(owner.Handle, index, out value));
					GC.KeepAlive(owner);
					return value;
				}

				set
				{
					NResult.Check(NFRecordSetDelta(owner.Handle, index, ref value));
					GC.KeepAlive(owner);
					unchecked
					{
						version++;
					}
				}
			}

			bool IList.IsReadOnly
			{
				get { return false; }
			}

			object IList.this[int index]
			{
				get
				{
					return this[index];
				}

				set
				{
					this[index] = (NFDelta)value;
				}
			}

			/// <summary>
			/// Removes the element at the specified index of the collection.
			/// </summary>
			/// <param name="index">The zero-based index of the element to remove.</param>
			public void RemoveAt(int index)
			{
				NResult.Check(NFRecordRemoveDelta(owner.Handle, index));
				GC.KeepAlive(owner);
				unchecked
				{
					version++;
				}
			}

			#endregion

			/// <summary>
			/// Removes all elements from the collection.
			/// </summary>
			public void Clear()
			{
				NResult.Check(NFRecordClearDeltas(owner.Handle));
				GC.KeepAlive(owner);
				unchecked
				{
					version++;
				}
			}

			bool IList.IsFixedSize
			{
				get { return false; }
			}

			/// <summary>
			/// Gets the number of elements contained in the collection.
			/// </summary>
			/// <value>The number of elements contained in the collection.</value>
			public int Count
			{
				get
				{
					int value;
					NResult.Check(NFRecordGetDeltaCount(owner.Handle, out value));
					GC.KeepAlive(owner);
					return value;
				}
			}

			#region IEnumerable implementation

			/// <summary>
			/// Returns an enumerator that can iterate through a collection.
			/// </summary>
			/// <returns>An <see cref="IEnumerator"/> for the entire collection.</returns>
			public IEnumerator GetEnumerator()
			{
				return new DeltaCollectionEnumerator(this);
			}

			#endregion

			/// <summary>
			/// Same snapshot rules as CoreCollectionEnumerator.
			/// </summary>
			[Serializable]
			private sealed class DeltaCollectionEnumerator : IEnumerator
			{
				private DeltaCollection collection;
				private int index = -1;
				private int count;
				private NFDelta current;
				private int version;

				public DeltaCollectionEnumerator(DeltaCollection collection)
				{
					this.collection = collection;
					count = collection.Count;
					version = collection.version;
				}

				public void Reset()
				{
					if (collection.version != version) throw new InvalidOperationException();
					index = -1;
				}

				public object Current
				{
					get
					{
						if (index == -1 || index == count) throw new InvalidOperationException();
						return current;
					}
				}

				public bool MoveNext()
				{
					if (collection.version != version) throw new InvalidOperationException();
					if (index != count) index++;
					if (index != count)
					{
						current = collection[index];
						return true;
					}
					return false;
				}
			}
		}

		/// <summary>Represents the collection of double cores.</summary>
		public sealed class DoubleCoreCollection : MarshalByRefObject, IList, ICollection, IEnumerable
		{
			[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetDoubleCoreCount")]
			private static extern int NFRecordGetDoubleCoreCount(IntPtr hRecord, out int value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetDoubleCore")]
			private static extern int NFRecordGetDoubleCore(IntPtr hRecord, int index, out NFDoubleCore value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordSetDoubleCore")]
			private static extern int NFRecordSetDoubleCore(IntPtr hRecord, int index, [In] ref NFDoubleCore value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetDoubleCores")]
			private static extern int NFRecordGetDoubleCores(IntPtr hRecord, IntPtr arDoubleCores);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordGetDoubleCoreCapacity")]
			private static extern int NFRecordGetDoubleCoreCapacity(IntPtr hRecord, out int pValue);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordSetDoubleCoreCapacity")]
			private static extern int NFRecordSetDoubleCoreCapacity(IntPtr hRecord, int value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordAddDoubleCore")]
			private static extern int NFRecordAddDoubleCore(IntPtr hRecord, [In] ref NFDoubleCore value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordInsertDoubleCore")]
			private static extern int NFRecordInsertDoubleCore(IntPtr hRecord, int index, [In] ref NFDoubleCore value);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordRemoveDoubleCore")]
			private static extern int NFRecordRemoveDoubleCore(IntPtr hRecord, int index);

			[DllImport("NTemplate.dll", EntryPoint = "NFRecordClearDoubleCores")]
			private static extern int NFRecordClearDoubleCores(IntPtr hRecord);

			private NFRecord owner;
			private int version;

			internal DoubleCoreCollection(NFRecord owner)
			{
				this.owner = owner;
			}

			#region IList implementation

			void IList.Insert(int index, object value)
			{
				Insert(index, (NFDoubleCore)value);
			}

			int IList.Add(object value)
			{
				return Add((NFDoubleCore)value);
			}

			#endregion

			#region IList explicit implementation

			void IList.Remove(object value)
			{
				throw new NotSupportedException();
			}

			bool IList.Contains(object value)
			{
				throw new NotSupportedException();
			}

			int IList.IndexOf(object value)
			{
				throw new NotSupportedException();
			}

			#endregion

			#region ICollection explicit implementation

			void ICollection.CopyTo(Array array, int index)
			{
				CopyTo((NFDoubleCore[])array, index);
			}

			#endregion

			#region IList implementation

			/// <summary>
			/// Inserts the specified <i>value</i> to the collection at the specified <i>index</i>.
			/// </summary>
			/// <param name="index">The zero-based index of where the value should be inserted.</param>
			/// <param name="value">The <see cref="NFDoubleCore"/> to insert.</param>
			public void Insert(int index, NFDoubleCore value)
			{
				NResult.Check(NFRecordInsertDoubleCore(owner.Handle, index, ref value));
				GC.KeepAlive(owner);
				// unchecked lets the counter wrap without throwing; only inequality with an
				// enumerator snapshot is tested.
				unchecked
				{
					version++;
				}
			}

			/// <summary>
			/// Adds the specified <i>value</i> to the collection.
			/// </summary>
			/// <param name="value">The <see cref="NFDoubleCore"/> to add.</param>
			/// <returns>Index where the value was added.</returns>
			public int Add(NFDoubleCore value)
			{
				NResult.Check(NFRecordAddDoubleCore(owner.Handle, ref value));
				GC.KeepAlive(owner);
				unchecked
				{
					version++;
				}
				// Assumes native Add appends at the end.
				return Count - 1;
			}

			#endregion

			#region ICollection detailed implementation

			/// <summary>
			/// Copies the entire collection to a compatible one-dimensional <see cref="Array"/>, starting at the specified <i>index</i> of the
			/// target array.
			/// </summary>
			/// <param name="array">The one-dimensional <see cref="Array"/> that is the destination of the values copied from collection. The
			/// <see cref="Array"/> must have zero-based indexing..</param>
			/// <param name="index">The zero-based index in array at which copying begins.</param>
			/// <exception cref="ArgumentNullException"><paramref name="array"/> is a <see langword="null"/> reference.</exception>
			/// <exception cref="ArgumentException"><paramref name="index"/> + Count is greater than length of the array.</exception>
			public void CopyTo(NFDoubleCore[] array, int index)
			{
				if (array == null) throw new ArgumentNullException("array");
				// The array must hold Count elements starting at index, because native code writes
				// them all.
				if (index + Count > array.Length)
					throw new ArgumentException("index plus Count is greater than length of the array");
				GCHandle gch = GCHandle.Alloc(array, GCHandleType.Pinned);
				try
				{
					// The offset is computed in long from the marshalled NFDoubleCore size.
					NResult.Check(NFRecordGetDoubleCores(owner.Handle,
						new IntPtr((long)gch.AddrOfPinnedObject() + (long)index * Marshal.SizeOf(typeof(NFDoubleCore)))));
					GC.KeepAlive(owner);
				}
				finally
				{
					gch.Free();
				}
			}

			#endregion

			/// <summary>
			/// Gets or sets the capacity of the collection.
			/// </summary>
			/// <value>The capacity of the collection.</value>
			public int Capacity
			{
				get
				{
					int value;
					NResult.Check(NFRecordGetDoubleCoreCapacity(owner.Handle, out value));
					GC.KeepAlive(owner);
					return value;
				}

				set
				{
					NResult.Check(NFRecordSetDoubleCoreCapacity(owner.Handle, value));
					GC.KeepAlive(owner);
				}
			}

			#region ICollection explicit implementation

			bool ICollection.IsSynchronized
			{
				get { return false; }
			}

			object ICollection.SyncRoot
			{
				get { return this; }
			}

			#endregion

			#region IList detailed implementation

			/// <summary>
			/// Gets or sets the element at the specified <i>index</i>.
			/// </summary>
			public NFDoubleCore this[int index]
			{
				get
				{
					NFDoubleCore value;
					NResult.Check(NFRecordGetDoubleCore(owner.Handle, index, out value));
					GC.KeepAlive(owner);
					return value;
				}

				set
				{
					NResult.Check(NFRecordSetDoubleCore(owner.Handle, index, ref value));
					GC.KeepAlive(owner);
					unchecked
					{
						version++;
					}
				}
			}

			bool IList.IsReadOnly
			{
				get { return false; }
			}

			object IList.this[int index]
			{
				get
				{
					return this[index];
				}

				set
				{
					this[index] = (NFDoubleCore)value;
				}
			}

			/// <summary>
			/// Removes the element at the specified index of the collection.
			/// </summary>
			/// <param name="index">The zero-based index of the element to remove.</param>
			public void RemoveAt(int index)
			{
				NResult.Check(NFRecordRemoveDoubleCore(owner.Handle, index));
				GC.KeepAlive(owner);
				unchecked
				{
					version++;
				}
			}

			#endregion

			/// <summary>
			/// Removes all elements from the collection.
			/// </summary>
			public void Clear()
			{
				NResult.Check(NFRecordClearDoubleCores(owner.Handle));
				GC.KeepAlive(owner);
				unchecked
				{
					version++;
				}
			}

			bool IList.IsFixedSize
			{
				get { return false; }
			}

			/// <summary>
			/// Gets the number of elements contained in the collection.
			/// </summary>
			/// <value>The number of elements contained in the collection.</value>
			public int Count
			{
				get
				{
					int value;
					NResult.Check(NFRecordGetDoubleCoreCount(owner.Handle, out value));
					GC.KeepAlive(owner);
					return value;
				}
			}

			#region IEnumerable implementation

			/// <summary>
			/// Returns an enumerator that can iterate through a collection.
			/// </summary>
			/// <returns>An <see cref="IEnumerator"/> for the entire collection.</returns>
			public IEnumerator GetEnumerator()
			{
				return new DoubleCoreCollectionEnumerator(this);
			}

			#endregion

			/// <summary>
			/// Same snapshot rules as CoreCollectionEnumerator.
			/// </summary>
			[Serializable]
			private sealed class DoubleCoreCollectionEnumerator : IEnumerator
			{
				private DoubleCoreCollection collection;
				private int index = -1;
				private int count;
				private NFDoubleCore current;
				private int version;

				public DoubleCoreCollectionEnumerator(DoubleCoreCollection collection)
				{
					this.collection = collection;
					count = collection.Count;
					version = collection.version;
				}

				public void Reset()
				{
					if (collection.version != version) throw new InvalidOperationException();
					index = -1;
				}

				public object Current
				{
					get
					{
						if (index == -1 || index == count) throw new InvalidOperationException();
						return current;
					}
				}

				public bool MoveNext()
				{
					if (collection.version != version) throw new InvalidOperationException();
					if (index != count) index++;
					if (index != count)
					{
						current = collection[index];
						return true;
					}
					return false;
				}
			}
		}
	}
}
