using System;
using System.Collections;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.InteropServices;
// ReSharper disable InconsistentNaming

namespace Neurotec.Biometrics
{
	/// <summary>
	/// NETemplate contains concatenation of multiple <see cref="NERecord"/>. 
	/// The NETemplate is a serialization of records and additional meta data that includes size and version fields.
	/// </summary>
	/// <seealso cref="NERecord"/>
	/// <example>
	/// <code title="C#">
	///	NETemplate template = new NETemplate();
	///	IEnumerator recordEnumerator;
	///	for (recordEnumerator = template.Records.GetEnumerator(); recordEnumerator.MoveNext();)
	///	{
	///		NERecord record = (NERecord) recordEnumerator.Current;
	/// 	// do something with record ...
	///	}
	/// </code>
	/// </example>
    public class NETemplate : NObject, ICloneable
    {
        private RecordCollection records;

        [DllImport("NTemplate.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        private static extern int NETemplateCalculateSize(int recordCount, [In] UIntPtr[] arRecordSizes, out UIntPtr size);

        [DllImport("NTemplate.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        private static extern int NETemplatePack(int recordCount, [In] IntPtr[] arRecords, [In] UIntPtr[] arRecordSizes, IntPtr buffer, UIntPtr bufferSize, out UIntPtr size);

        [DllImport("NTemplate.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        private static extern int NETemplateUnpack(IntPtr buffer, UIntPtr bufferSize, out byte majorVersion, out byte minorVersion, out uint size, out byte headerSize, out int recordCount, [Out] IntPtr[] arRecords, [Out] UIntPtr[] arRecordSizes);

        [DllImport("NTemplate.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        private static extern int NETemplateCheck(IntPtr buffer, UIntPtr bufferSize);

        [DllImport("NTemplate.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        private static extern int NETemplateGetRecordCountMem(IntPtr buffer, UIntPtr bufferSize, out int value);

        [DllImport("NTemplate.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        private static extern int NETemplateCreate(out IntPtr hTemplate);

		[DllImport("NTemplate.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        private static extern int NETemplateCreateFromMemory(IntPtr buffer, UIntPtr bufferSize, uint flags, [Out, MarshalAs(UnmanagedType.LPStruct)] NETemplateInfo.InfoData info, out IntPtr hTemplate);

		[DllImport("NTemplate.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        private static extern void NETemplateFree(IntPtr hTemplate);

        [DllImport("NTemplate.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        private static extern int NETemplateClone(IntPtr hTemplate, out IntPtr hClonedTemplate);

        [DllImport("NTemplate.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        private static extern int NETemplateGetSize(IntPtr hTemplate, uint flags, out UIntPtr size);

        [DllImport("NTemplate.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        private static extern int NETemplateSaveToMemory(IntPtr hTemplate, IntPtr buffer, UIntPtr bufferSize, uint flags, out UIntPtr size);

        private static IntPtr Create()
        {
            IntPtr template;
            NResult.Check(NETemplateCreate(out template));
            return template;
        }

		private static IntPtr Create(IntPtr buffer, int bufferSize, uint flags, out NETemplateInfo info)
		{
			if (bufferSize < 0)
			{
				throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			}

			// The native call fills this structure through the LPStruct marshalling. It is wrapped
			// into NETemplateInfo only after NResult.Check succeeds, so a failed unpack never
			// produces an info object.
			NETemplateInfo.InfoData infoData = new NETemplateInfo.InfoData();
			IntPtr template;
			// A negative size is rejected above, so this cast cannot wrap. Without that check, -1
			// would become 4294967295 and the native side would read far past the buffer.
			NResult.Check(NETemplateCreateFromMemory(buffer, new UIntPtr((uint)bufferSize), flags, infoData, out template));
			info = new NETemplateInfo(infoData, true);
			return template;
		}

		private static IntPtr Create(byte[] buffer, uint flags, out NETemplateInfo info)
		{
			if (buffer == null)
			{
				throw new ArgumentNullException("buffer");
			}
			// The buffer is pinned so the garbage collector cannot move it while the native call
			// reads from its address. The handle is freed in the finally block even when the
			// native call throws.
			GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return Create(bufferHandle.AddrOfPinnedObject(), buffer.Length, flags, out info);
			}
			finally
			{
				bufferHandle.Free();
			}
		}

		private static IntPtr Create(IntPtr buffer, int bufferSize, uint flags)
        {
            if (bufferSize < 0)
            {
                throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
            }

            IntPtr template;
            // Passing null for the info structure lets the native side skip reporting template
            // info. This is the only difference from the overload above.
            NResult.Check(NETemplateCreateFromMemory(buffer, new UIntPtr((uint)bufferSize), flags, null, out template));
            return template;
        }

        private static IntPtr Create(byte[] buffer, uint flags)
        {
            if (buffer == null)
            {
                throw new ArgumentNullException("buffer");
            }
            GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
            try
            {
                return Create(bufferHandle.AddrOfPinnedObject(), buffer.Length, flags);
            }
            finally
            {
                bufferHandle.Free();
            }
        }

        /// <summary>
        /// Calculates packed size of template that contains records with specified sizes.
        /// </summary>
        /// <param name="recordSizes">Array of record size.</param>
        /// <returns>
        /// Size of packed <see cref="NETemplate"/> instance, if successfull; otherwise, an <see cref="NBiometricException"/> is thrown
        /// </returns>
        /// <exception cref="NBiometricException">If an error occurred.</exception>
        public static int CalculateSize(int[] recordSizes)
        {
            if (recordSizes == null)
            {
                throw new ArgumentNullException("recordSizes");
            }

            int recordCount = recordSizes.Length;
            UIntPtr[] uRecordSizes = new UIntPtr[recordCount];
            for (int i = 0; i != recordCount; i++)
            {
				if (recordSizes[i] < 0)
				{
					throw new ArgumentException("One of recordSizes is less than zero", "recordSizes");
				}
				uRecordSizes[i] = new UIntPtr((uint)recordSizes[i]);
            }

            UIntPtr size;
            NResult.Check(NETemplateCalculateSize(recordCount, uRecordSizes, out size));
            return (int)size.ToUInt32();
        }

        /// <summary>
        /// Packs an array of records.
        /// </summary>
        /// <param name="records">Records to pack.</param>
        /// <returns>
        /// Packed <see cref="NETemplate"/>, if successfull; otherwise, an <see cref="NBiometricException"/> is thrown
		/// </returns>
        /// <param name="recordSizes">Array of record sizes.</param>
        public static byte[] Pack(IntPtr[] records, int[] recordSizes)
        {
			// A null records or recordSizes array is treated as empty. Two nulls therefore pack a
			// template with zero records rather than throwing.
			if (records == null)
			{
				records = new IntPtr[0];
			}
			if (recordSizes == null)
			{
				recordSizes = new int[0];
			}
			int recordCount = records.Length;
			// Each pointer is paired with the size at the same index, so the two arrays must have
			// equal length.
			if (recordCount != recordSizes.Length)
			{
				throw new ArgumentException("records and recordSizes lengths do not match");
			}

			UIntPtr[] uRecordSizes = new UIntPtr[recordCount];
			for (int i = 0; i != recordCount; i++)
			{
				// Sizes are checked before any native call, because the uint cast below would turn
				// a negative value into a huge size.
				if (recordSizes[i] < 0)
				{
					throw new ArgumentException("One of recordSizes is less than zero", "recordSizes");
				}
				uRecordSizes[i] = new UIntPtr((uint)recordSizes[i]);
			}

			UIntPtr size;
			// The packed size is calculated first so the buffer can be allocated at its exact
			// length. NETemplatePack then writes into that fixed space.
			NResult.Check(NETemplateCalculateSize(recordCount, uRecordSizes, out size));
			byte[] buffer = new byte[(int)size.ToUInt32()];
			GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				UIntPtr packedSize;
				NResult.Check(NETemplatePack(recordCount, records, uRecordSizes, bufferHandle.AddrOfPinnedObject(), size, out packedSize));
				// The size reported by the pack call must equal the precomputed size. If they
				// differed, the returned array would have the wrong length for its content, so the
				// mismatch throws instead of returning.
				if (size != packedSize)
				{
					throw new Exception("Packed and calculated size of NETemplate do not match");
				}
			}
			finally
			{
				bufferHandle.Free();
			}
			return buffer;
        }

        /// <summary>
        /// Packs an array of records.
        /// </summary>
        /// <param name="records">Records to pack.</param>
        /// <returns>
        /// Packed <see cref="NETemplate"/>, if successfull; otherwise, an <see cref="NBiometricException"/> is thrown
        /// </returns>
        public static byte[] Pack(params byte[][] records)
        {
            if (records == null)
            {
                records = new byte[0][];
            }
            int recordCount = records.Length;
            GCHandle[] recordHandles = new GCHandle[recordCount];
            IntPtr[] recordPointers = new IntPtr[recordCount];
            int[] recordSizes = new int[recordCount];
            for (int i = 0; i != recordCount; i++)
            {
                if (records[i] == null)
                {
                    throw new ArgumentException();
                }
                // Every record array stays pinned until Pack returns. The native pack reads
                // straight from these addresses, so they must not move while it runs.
                recordHandles[i] = GCHandle.Alloc(records[i], GCHandleType.Pinned);
                recordPointers[i] = recordHandles[i].AddrOfPinnedObject();
                recordSizes[i] = records[i].Length;
            }
            // The pinned handles are released in the finally block whether the pack succeeds or
            // throws.
            try
            {
                return Pack(recordPointers, recordSizes);
            }
            finally
            {
                // This loop frees exactly the recordCount handles allocated above.
                for (int i = 0; i != recordCount; i++)
                {
                    recordHandles[i].Free();
                }
            }
        }

        /// <summary>
        /// Unpacks currently held packed <see cref="NETemplate"/>.
        /// </summary>
        /// <param name="buffer">A memory buffer where packed <see cref="NETemplate"/> is held.</param>
        /// <param name="bufferSize">Contains the size of the memory buffer.</param>
        /// <param name="majorVersion">Integer major version of packed <see cref="NETemplate"/></param>
        /// <param name="minorVersion">Integer minor version of packed <see cref="NETemplate"/></param>
        /// <param name="size">Size of packed <see cref="NETemplate"/>.</param>
        /// <param name="headerSize">Size of NETemplate header.</param>
        /// <param name="records">Indicates an array of records.</param>
        /// <param name="recordSizes">Indicates an array of record sizes.</param>
        /// <returns>The number of records.</returns>
        [SuppressMessage("Microsoft.Design", "CA1021:AvoidOutParameters", MessageId = "4#"), SuppressMessage("Microsoft.Design", "CA1021:AvoidOutParameters", MessageId = "3#"), SuppressMessage("Microsoft.Design", "CA1021:AvoidOutParameters", MessageId = "5#"), SuppressMessage("Microsoft.Design", "CA1021:AvoidOutParameters", MessageId = "6#"), SuppressMessage("Microsoft.Design", "CA1021:AvoidOutParameters", MessageId = "2#"), SuppressMessage("Microsoft.Design", "CA1021:AvoidOutParameters", MessageId = "1#")]
        public static int Unpack(IntPtr buffer, int bufferSize, out byte majorVersion, out byte minorVersion, out uint size, out byte headerSize, out IntPtr[] records, out int[] recordSizes)
        {
            UIntPtr uBufferSize = new UIntPtr((uint)bufferSize);
            int recordCount;
            // The native call fills caller-supplied arrays, so they are sized to the largest
            // record count a packed template can hold, MaxRecordCount (255). Only the first
            // recordCount entries are valid afterwards.
            IntPtr[] unpackedRecords = new IntPtr[MaxRecordCount];
            UIntPtr[] unpackedRecordSizes = new UIntPtr[MaxRecordCount];
            NResult.Check(NETemplateUnpack(buffer, uBufferSize, out majorVersion, out minorVersion, out size, out headerSize, out recordCount, unpackedRecords, unpackedRecordSizes));
            // The results are trimmed to the real record count, so callers never see the unused
            // tail of the 255-slot arrays.
            records = new IntPtr[recordCount];
            recordSizes = new int[recordCount];
            for (int i = 0; i != recordCount; i++)
            {
                records[i] = unpackedRecords[i];
                // Each native size is narrowed to int. A record count of 0 yields empty arrays and
                // a return value of 0.
                recordSizes[i] = (int)unpackedRecordSizes[i].ToUInt32();
            }
            return recordCount;
        }

        /// <summary>
        /// Unpacks currently held packed <see cref="NETemplate"/>.
        /// </summary>
        /// <param name="buffer">A memory buffer where packed <see cref="NETemplate"/> is held.</param>
        /// <param name="bufferSize">Contains the size of the memory buffer.</param>
        /// <param name="majorVersion">Integer major version of packed <see cref="NETemplate"/></param>
        /// <param name="minorVersion">Integer minor version of packed <see cref="NETemplate"/></param>
        /// <param name="size">Size of packed <see cref="NETemplate"/>.</param>
        /// <param name="headerSize">Size of NETemplate header.</param>
        /// <param name="records">Indicates an array of records.</param>
        [SuppressMessage("Microsoft.Design", "CA1021:AvoidOutParameters", MessageId = "4#"), SuppressMessage("Microsoft.Design", "CA1021:AvoidOutParameters", MessageId = "3#")]
        public static void Unpack(IntPtr buffer, int bufferSize, out byte majorVersion, out byte minorVersion, out uint size, out byte headerSize, out byte[][] records)
        {
            IntPtr[] unpackedRecords;
            int[] unpackedRecordSizes;

            int recordCount = Unpack(buffer, bufferSize, out majorVersion, out minorVersion, out size, out headerSize, out unpackedRecords, out unpackedRecordSizes);

            // Record bytes are copied into managed arrays here. With the byte[] overload the
            // source buffer is still pinned during this copy, because the pinning happens in the
            // caller.
            records = new byte[recordCount][];
            for (int i = 0; i != recordCount; i++)
            {
                records[i] = new byte[unpackedRecordSizes[i]];
                // Each record pointer addresses bytes inside the packed buffer, so the copy must
                // finish while that buffer is still valid.
                Marshal.Copy(unpackedRecords[i], records[i], 0, unpackedRecordSizes[i]);
            }
        }

        /// <summary>
        /// Unpacks currently held packed <see cref="NETemplate"/>.
        /// </summary>
        /// <param name="buffer">A memory buffer where packed <see cref="NETemplate"/> is held.</param>
        /// <param name="majorVersion">Byte major version of packed <see cref="NETemplate"/>.</param>
        /// <param name="minorVersion">Byte minor version of packed <see cref="NETemplate"/>.</param>
        /// <param name="size">Size of packed <see cref="NETemplate"/>.</param>
        /// <param name="headerSize">Size of NETemplate header.</param>
        /// <param name="records">Indicates an array of records.</param>
        /// <param name="recordSizes">Indicates an array of record sizes.</param>
        /// <returns>The number of records.</returns>
        [SuppressMessage("Microsoft.Design", "CA1021:AvoidOutParameters", MessageId = "4#"), SuppressMessage("Microsoft.Design", "CA1021:AvoidOutParameters", MessageId = "2#"), SuppressMessage("Microsoft.Design", "CA1021:AvoidOutParameters", MessageId = "3#"), SuppressMessage("Microsoft.Design", "CA1021:AvoidOutParameters", MessageId = "5#"), SuppressMessage("Microsoft.Design", "CA1021:AvoidOutParameters", MessageId = "6#"), SuppressMessage("Microsoft.Design", "CA1021:AvoidOutParameters", MessageId = "1#")]
        public static int Unpack(byte[] buffer, out byte majorVersion, out byte minorVersion, out uint size, out byte headerSize, out IntPtr[] records, out int[] recordSizes)
        {
            if (buffer == null)
            {
                throw new ArgumentNullException("buffer");
            }
            GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
            try
            {
                return Unpack(bufferHandle.AddrOfPinnedObject(), buffer.Length, out majorVersion, out minorVersion, out size, out headerSize, out records, out recordSizes);
            }
            finally
            {
                bufferHandle.Free();
            }
        }

        /// <summary>
        /// Unpacks currently held packed <see cref="NETemplate"/>.
        /// </summary>
        /// <param name="buffer">A memory buffer where packed <see cref="NETemplate"/> is held.</param>
        /// <param name="majorVersion">Byte major version of packed <see cref="NETemplate"/>.</param>
        /// <param name="minorVersion">Byte minor version of packed <see cref="NETemplate"/>.</param>
        /// <param name="size">Size of packed <see cref="NETemplate"/>.</param>
        /// <param name="headerSize">Size of NETemplate header.</param>
        /// <param name="records">Indicates an array of records.</param>
        [SuppressMessage("Microsoft.Design", "CA1021:AvoidOutParameters", MessageId = "4#")]
        public static void Unpack(byte[] buffer, out byte majorVersion, out byte minorVersion, out uint size, out byte headerSize, out byte[][] records)
        {
            if (buffer == null)
            {
                throw new ArgumentNullException("buffer");
            }
            GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
            try
            {
                // This call runs inside the try block, so both unpacking and the copy of record
                // bytes happen while the buffer is pinned.
                Unpack(bufferHandle.AddrOfPinnedObject(), buffer.Length, out majorVersion, out minorVersion, out size, out headerSize, out records);
            }
            finally
            {
                bufferHandle.Free();
            }
        }

        /// <summary>
        /// Checks if buffer contains correctly packed <see cref="NETemplate"/>.
        /// </summary>
        /// <param name="buffer">A pointer to the memory buffer where packed NETemplate is held.</param>
        /// <param name="bufferSize">Contains the size of the memory buffer.</param>
        /// <exception cref="NBiometricException">If an error occurred.</exception>
        public static void Check(IntPtr buffer, int bufferSize)
        {
            if (bufferSize < 0)
            {
				throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
            }
            // An invalid buffer is reported by NResult.Check throwing the exception it maps the
            // result code to, not by a return value.
            NResult.Check(NETemplateCheck(buffer, new UIntPtr((uint)bufferSize)));
        }

        /// <summary>
        /// Checks if buffer contains correctly packed <see cref="NETemplate"/>.
        /// </summary>
        /// <param name="buffer">Packed NETemplate to check.</param>
        /// <exception cref="NBiometricException">If an error occurred.</exception>
        public static void Check(byte[] buffer)
        {
            if (buffer == null)
            {
                throw new ArgumentNullException("buffer");
            }
            GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
            try
            {
                Check(bufferHandle.AddrOfPinnedObject(), buffer.Length);
            }
            finally
            {
                bufferHandle.Free();
            }
        }

        /// <summary>
        /// Gets number of records held in packed <see cref="NETemplate"/>.
        /// </summary>
        /// <param name="buffer">Pointer to the memory buffer that holds packed <see cref="NETemplate"/>.</param>
        /// <param name="bufferSize">Size of the memory buffer that holds packed <see cref="NETemplate"/>.</param>
        /// <returns>
        /// Number of records in <see cref="NETemplate"/> instance, if successfull; otherwise, an <see cref="NBiometricException"/> is thrown
        /// </returns>
        /// <exception cref="NBiometricException">If an error occurred.</exception>
        public static int GetRecordCount(IntPtr buffer, int bufferSize)
        {
            if (bufferSize < 0)
			{
				throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			}
            int count;
            // Only the header needs to be read to get the count. The records themselves are not
            // unpacked.
            NResult.Check(NETemplateGetRecordCountMem(buffer, new UIntPtr((uint)bufferSize), out count));
            return count;
        }

        /// <summary>
        /// Gets number of records held in packed <see cref="NETemplate"/>.
        /// </summary>
        /// <param name="buffer">Contains packed <see cref="NETemplate"/>.</param>
        /// <returns>
        /// Number of records in <see cref="NETemplate"/> instance, if successfull; otherwise, an <see cref="NBiometricException"/> is thrown
        /// </returns>
        /// <exception cref="NBiometricException">If an error occurred.</exception>
        public static int GetRecordCount(byte[] buffer)
        {
            if (buffer == null)
            {
                throw new ArgumentNullException("buffer");
            }
            GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
            try
            {
                return GetRecordCount(bufferHandle.AddrOfPinnedObject(), buffer.Length);
            }
            finally
            {
                bufferHandle.Free();
            }
        }

		/// <summary>
		/// Makes NObject subclass from Neurotec object
		/// </summary>
		/// <param name="handle">Neurotec object</param>
		/// <returns>NObject subclass</returns>
		public static NETemplate FromHandle(IntPtr handle)
		{
			// By default the new wrapper owns the handle, so disposing it releases the native
			// template through NETemplateFree.
			return FromHandle(handle, true);
		}

		/// <summary>
		/// Makes NObject subclass from Neurotec object
		/// </summary>
		/// <param name="handle">Neurotec object</param>
		/// <param name="ownsHandle">
		/// A <see cref="T:System.Boolean"/> indicating whether current instance owns an object
		/// </param>
		/// <returns>NObject subclass</returns>
		public static NETemplate FromHandle(IntPtr handle, bool ownsHandle)
		{
			return new NETemplate(handle, ownsHandle);
		}

        /// <summary>
        /// The record collection is built from the native template's current records during
        /// construction. A template loaded from a buffer therefore exposes its records straight
        /// away.
        /// </summary>
        protected NETemplate(IntPtr handle, bool ownsHandle) : base(handle, ownsHandle)
        {
            records = new RecordCollection(this);
        }

        /// <summary>
        /// Initializes an <see cref="NETemplate"/> instance.
        /// </summary>
        public NETemplate() : this(Create(), true)
        {
        }

        /// <summary>
        ///  Initializes an <see cref="NETemplate"/> instance from packed NETemplate.
        /// </summary>
        /// <param name="buffer">A pointer to the memory buffer where packed NETemplate is held.</param>
        /// <param name="bufferLength">Contains the size of the memory buffer.</param>
        /// <exception cref="NBiometricException">If an error occurred.</exception>
        public NETemplate(IntPtr buffer, int bufferLength) : this(Create(buffer, bufferLength, 0), true)
        {
        }

        /// <summary>
        /// Initializes an <see cref="NETemplate"/> instance from packed NETemplate.
        /// <param name="buffer">A pointer to packed <see cref="NETemplate"/>.</param>
        /// <param name="bufferLength">Contains the size of packed NETemplate.</param>
        /// <param name="flags">Flags that can be used to specify conditions for NETemplate unpacking. If flags is zero, all records of NETemplate will be unpacked.</param>
        /// </summary>
        /// <exception cref="NBiometricException">If an error occurred.</exception>
        public NETemplate(IntPtr buffer, int bufferLength, uint flags)
            : this(Create(buffer, bufferLength, flags), true)
        {
        }

		/// <summary>
		/// Initializes an <see cref="NETemplate"/> instance from packed NETemplate.
		/// </summary>
		/// <param name="buffer">A memory buffer where packed <see cref="NETemplate"/> is held.</param>
		/// <param name="bufferLength">Size of the memory buffer that contains packed <see cref="NETemplate"/> instance.</param>
		/// <param name="info">Indicates <see cref="NETemplateInfo"/> of packed <see cref="NETemplate"/>.</param>
		public NETemplate(IntPtr buffer, int bufferLength, out NETemplateInfo info)
			: this(buffer, bufferLength, 0, out info)
		{
		}

		/// <summary>
		/// Initializes an <see cref="NETemplate"/> instance from packed NETemplate.
		/// </summary>
		/// <param name="buffer">A memory buffer where packed <see cref="NETemplate"/> is held.</param>
		/// <param name="bufferLength">Size of the memory buffer that contains packed <see cref="NETemplate"/> instance.</param>
		/// <param name="flags">Flags that can be used to specify conditions for <see cref="NETemplate"/> unpacking. If flags is zero, all records of <see cref="NETemplate"/> will be unpacked.</param>
		/// <param name="info">Indicates <see cref="NETemplateInfo"/> of packed <see cref="NETemplate"/></param>
		public NETemplate(IntPtr buffer, int bufferLength, uint flags, out NETemplateInfo info)
            : this(Create(buffer, bufferLength, flags, out info), true)
		{
		}

        /// <summary>
        /// Initializes an NETemplate instance from packed NETemplate.
        /// </summary>
        /// <param name="buffer">Packed NETemplate.</param>
        /// <exception cref="NBiometricException">If an error occurred.</exception>
        public NETemplate(byte[] buffer) : this(Create(buffer, 0), true)
        {
        }

        /// <summary>
        /// Initializes an NETemplate instance from packed NETemplate.
        /// </summary>
        /// <param name="buffer">Packed NETemplate to unpack.</param>
        /// <param name="flags">Flags that can be used to specify conditions for NETemplate unpacking. If flags is zero, all records of the NETemplate will be unpacked.</param>
        /// <exception cref="NBiometricException">If an error occurred.</exception>
        public NETemplate(byte[] buffer, uint flags)
            : this(Create(buffer, flags), true)
        {
        }

		/// <summary>
		/// Initializes an NETemplate instance from packed NETemplate.
		/// </summary>
		/// <param name="buffer">Packed NETemplate to unpack</param>
		/// <param name="info">Indicates <see cref="NETemplateInfo"/> of packed <see cref="NETemplate"/>.</param>
		public NETemplate(byte[] buffer, out NETemplateInfo info)
			: this(buffer, 0, out info)
		{
		}

		/// <summary>
		/// Initializes an NETemplate instance from packed NETemplate.
		/// </summary>
		/// <param name="buffer">Packed NETemplate to unpack</param>
		/// <param name="flags">Flags that can be used to specify conditions for NETemplate unpacking. If flags is zero, all records of the NETemplate will be unpacked.</param>
		/// <param name="info">Indicates <see cref="NETemplateInfo"/> of packed <see cref="NETemplate"/>.</param>
		public NETemplate(byte[] buffer, uint flags, out NETemplateInfo info)
			: this(Create(buffer, flags, out info), true)
		{
		}

		/// <summary>
		/// Gets <see cref="NETemplate"/> packed size.
		/// </summary>
		/// <exception cref="NBiometricException">If an error occurred.</exception>
        public int GetSize(uint flags)
        {
            UIntPtr size;
            // Handle is read before the native call, so the template is kept alive below until the
            // call has returned. Otherwise a finalizer could free the handle while native code is
            // still using it.
            NResult.Check(NETemplateGetSize(Handle, flags, out size));
            GC.KeepAlive(this);
            return (int)size.ToUInt32();
        }


		/// <summary>
		/// Gets <see cref="NETemplate"/> packed size.
		/// </summary>
		/// <exception cref="NBiometricException">If an error occurred.</exception>
		public int GetSize()
        {
            return GetSize(0);
        }

        /// <summary>
        /// Packs this instance to memory buffer described with specified parameters.
        /// </summary>
        /// <param name="buffer">Memory buffer to hold packed template.</param>
        /// <param name="bufferSize">Contains the size of specified memory buffer.</param>
        /// <param name="flags">Flags that can be used to specify conditions for NETemplate packing. If flags is zero, all records of the NETemplate will be packed into the memory buffer.</param>
        /// <returns>
        /// Number of bytes of packed template, if successfull; otherwise, an <see cref="NBiometricException"/> is thrown
        /// </returns>
        /// <exception cref="NBiometricException">If an error occurred.</exception>
        public int Save(IntPtr buffer, int bufferSize, uint flags)
        {
            if (bufferSize < 0)
            {
                throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
            }
            UIntPtr size;
            NResult.Check(NETemplateSaveToMemory(Handle, buffer, new UIntPtr((uint)bufferSize), flags, out size));
            // KeepAlive follows the native call for the same reason. The handle must not be freed
            // while NETemplateSaveToMemory is running.
            GC.KeepAlive(this);
            return (int)size.ToUInt32();
        }

        /// <summary>
        /// Packs this instance to memory buffer described with specified parameters
        /// </summary>
        /// <param name="buffer">Memory buffer to hold packed NETemplate. Can be <see langword="null"/>.</param>
        /// <param name="flags">Flags that can be used to specify conditions for <see cref="NETemplate"/> packing. If flags is zero, all records of the <see cref="NETemplate"/> will be packed into the memory buffer.</param>
        /// <returns>
        /// Number of bytes of packed template, if successfull; otherwise, an <see cref="NBiometricException"/> is thrown
        /// </returns>
        /// <exception cref="NBiometricException">If an error occurred.</exception>
        public int Save(byte[] buffer, uint flags)
        {
            if (buffer == null)
            {
                // A null array is sent to the native save as a null pointer with zero size, rather
                // than being pinned.
                return Save(IntPtr.Zero, 0, flags);
            }
 
            GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
            try
            {
                return Save(bufferHandle.AddrOfPinnedObject(), buffer.Length, flags);
            }
            finally
            {
                bufferHandle.Free();
            }
        }

        /// <summary>
		/// Packs this instance with specified flags to memory buffer created on fly.
        /// </summary>
        /// <param name="flags">Flags that can be used to specify conditions for NETemplate packing.</param>
        /// <returns>
        /// Packed <see cref="NETemplate"/>, if successfull; otherwise, an <see cref="NBiometricException"/> is thrown
        /// </returns>
        /// <exception cref="NBiometricException">If an error occurred.</exception>
		public byte[] Save(uint flags)
		{
			// The buffer is allocated at the size reported for the same flags. The save below is
			// then expected to fill it exactly.
			int size = GetSize(flags);
			byte[] buffer = new byte[size];
			// If the saved byte count differs from the reported size, the method throws rather
			// than return an array whose length does not match its content.
			if (Save(buffer, flags) != size)
			{
				throw new Exception("Packed and calculated size of NETemplate do not match");
			}
			return buffer;
		}

        /// <summary>
        /// Packs this instance to specified memory buffer
        /// </summary>
        /// <param name="buffer">Memory buffer to hold packed NETemplate.</param>
        /// <param name="bufferSize">Contains the size of specified memory buffer.</param>
        /// <returns>
        /// Number of bytes of packed template, if successfull; otherwise, an <see cref="NBiometricException"/> is thrown
        /// </returns>
        /// <exception cref="NBiometricException">If an error occurred.</exception>
        public int Save(IntPtr buffer, int bufferSize)
        {
            return Save(buffer, bufferSize, 0);
        }

        /// <summary>
        /// Packs this instance to specified memory buffer
        /// </summary>
        /// <param name="buffer">Memory buffer to hold packed NETemplate.</param>
        /// <returns>
        /// Number of bytes of packed template, if successfull; otherwise, an <see cref="NBiometricException"/> is thrown
        /// </returns>
        /// <exception cref="NBiometricException">If an error occurred.</exception>
        public int Save(byte[] buffer)
        {
            return Save(buffer, 0);
        }

		/// <summary>
		/// Packs this instance into a byte array. 
		/// </summary>
		/// <returns>
		/// Packed <see cref="NETemplate"/>, if successfull; otherwise, an <see cref="NBiometricException"/> is thrown
		/// </returns>
		/// <exception cref="NBiometricException">If an error occurred.</exception>
		/// The byte array returned is of the exact size.
		public byte[] Save()
		{
			return Save(0);
		}

        /// <summary>
        /// Records collection of this template
        /// </summary>
        /// <seealso cref="RecordCollection"/>
        public RecordCollection Records
        {
            get
            {
                // Check() is run on every access before the collection is handed out.
                Check();
                return records;
            }
        }

        protected override void FreeHandle(IntPtr handle)
        {
            // This releases the native template. A wrapper created with ownsHandle false does not
            // own its handle.
            NETemplateFree(handle);
        }

        protected override void Dispose(bool disposing)
        {
            // Records are disposed only on an explicit Dispose. During finalization other managed
            // objects may already have been finalized, so they are not touched, but the reference
            // is dropped in either case.
            if (disposing)
            {
                records.Dispose();
            }
            records = null;
            base.Dispose(disposing);
        }

        #region ICloneable Members
        /// <summary>
        /// Creates a new object that is a copy of the current instance.
        /// </summary>
        /// <returns>A new object that is a copy of this instance.</returns>
        public object Clone()
        {
            IntPtr handle;
            // The clone is a separate native template. The new wrapper owns it and builds its own
            // record collection from it.
            NResult.Check(NETemplateClone(Handle, out handle));
            GC.KeepAlive(this);
            return new NETemplate(handle, true);
        }
        #endregion

        #region Subclasses
        /// <summary>
        /// Records are wrapped with ownsHandle false because the native template owns their memory.
        /// A record is freed with the template, not on its own.
        /// </summary>
        private sealed class Record : NERecord
        {
            internal NETemplate owner;

            public Record(IntPtr handle, NETemplate owner)
                : base(handle, false)
            {
                this.owner = owner;
            }

            /// <summary>
            /// A record counts as owned only while it is still attached to a template.
            /// RemoveInternal clears owner before disposing it.
            /// </summary>
            protected override bool IsOwned => owner != null;
        }

        /// <summary>
        /// A collection that stores <see cref="NERecord"/>.
        /// </summary>
        [Serializable]
        public sealed class RecordCollection : CollectionBase
        {
            /// <summary>
            /// Collection entries mirror the native record list index for index. Every change goes
            /// through a native call first, then through InnerList.
            /// </summary>
            NETemplate owner;

            #region Native functions
            [DllImport("NTemplate.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
            private static extern int NETemplateGetRecordCount(IntPtr hTemplate, out int value);

            [DllImport("NTemplate.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
            private static extern int NETemplateGetRecord(IntPtr hTemplate, int index, out IntPtr value);

            [DllImport("NTemplate.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
            private static extern int NETemplateGetRecordCapacity(IntPtr hTemplate, out int value);

            [DllImport("NTemplate.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
            private static extern int NETemplateSetRecordCapacity(IntPtr hTemplate, int value);

            // records management

            [DllImport("NTemplate.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
            private static extern int NETemplateAddRecord(IntPtr hTemplate, uint flags, out IntPtr hRecord);

            [DllImport("NTemplate.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
            private static extern int NETemplateAddRecordFromMemory(IntPtr hTemplate, IntPtr buffer, UIntPtr bufferSize, uint flags, out IntPtr hRecord);

            [DllImport("NTemplate.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
            private static extern int NETemplateAddRecordCopy(IntPtr hTemplate, IntPtr hSrcRecord, out IntPtr hRecord);

            [DllImport("NTemplate.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
            private static extern int NETemplateRemoveRecord(IntPtr hTemplate, int index);

            [DllImport("NTemplate.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
            private static extern int NETemplateClearRecords(IntPtr hTemplate);
            #endregion

            internal RecordCollection(NETemplate owner)
            {
                this.owner = owner;
                // The managed list capacity is synced with the native capacity before the records
                // are loaded.
                UpdateCapacity();
                int count;
                NResult.Check(NETemplateGetRecordCount(owner.Handle, out count));
            					
                // Records are read in native index order, so InnerList[i] wraps native record i.
                // OnRemove depends on that alignment.
                for (int i = 0; i != count; i++)
                {
                    IntPtr hRecord;
                    NResult.Check(NETemplateGetRecord(owner.Handle, i, out hRecord));
                    // The private Add writes directly to InnerList, which bypasses OnInsert, the
                    // hook that rejects public inserts.
                    Add(hRecord);
                }
            }

            private void UpdateCapacity()
            {
                int capacity;
                NResult.Check(NETemplateGetRecordCapacity(owner.Handle, out capacity));
                GC.KeepAlive(owner);
                // This mirrors the native capacity so Capacity and InnerList agree after the
                // native side grows or shrinks its storage.
                InnerList.Capacity = capacity;
            }

            private NERecord Add(IntPtr hRecord)
            {
                NERecord record = new Record(hRecord, owner);
                InnerList.Add(record);
                return record;
            }

            private void RemoveInternal(Record value)
            {
                // The owner is cleared before Dispose so the record no longer reports itself as
                // owned while it is being released.
                value.owner = null;
                value.Dispose();
            }

            private void ClearInternal()
            {
                // This only detaches and disposes the wrappers. Callers clear InnerList itself
                // afterwards.
                int count = InnerList.Count;
                for (int i = 0; i != count; i++)
                {
                    RemoveInternal((Record)InnerList[i]);
                }
            }

            protected override void OnClear()
            {
                // The native records are cleared first. If that call fails, the exception leaves
                // the managed list unchanged, so the two lists stay in step.
                NResult.Check(NETemplateClearRecords(owner.Handle));
                GC.KeepAlive(owner);
                ClearInternal();
                base.OnClear();
            }

            protected override void OnInsert(int index, object value)
            {
                owner.Check();
                // Inserting or replacing at an arbitrary index is not supported. Records can only
                // be appended through the Add methods, which create them natively.
                throw new NotSupportedException();
            }

            protected override void OnRemove(int index, object value)
            {
                // The native record at the same index is removed first. Because the lists are
                // aligned, index identifies the same record on both sides.
                NResult.Check(NETemplateRemoveRecord(owner.Handle, index));
                GC.KeepAlive(owner);
                // The wrapper is disposed after its native record is gone, so callers must not use
                // it after removal.
                RemoveInternal((Record)value);
                base.OnRemove(index, value);
            }

            protected override void OnSet(int index, object oldValue, object newValue)
            {
                owner.Check();
                // Replacing an entry is rejected after the owner check runs.
                throw new NotSupportedException();
            }

            /// <summary>
            /// Adds an <see cref="NERecord"/> entry with flags set to DWORD flags (0) to the collection.
            /// </summary>
            /// <returns>The <see cref="NERecord"/> entry at the new index.</returns>
            /// <exception cref="NBiometricException">If an error occurred.</exception>
            public NERecord Add()
            {
                return Add(0);
            }

            /// <summary>
            /// Adds an <see cref="NERecord"/> entry with specified flags to the collection.
            /// </summary>
            /// <param name="flags">Flags that will be assigned to created <see cref="NERecord"/>.</param>
            /// <returns>The <see cref="NERecord"/> entry at the new index.</returns>
            /// <exception cref="NBiometricException">If an error occurred.</exception>
            /// <seealso cref="NERecord"/>
            public NERecord Add(uint flags)
            {
                IntPtr hRecord;
                // The native template creates and owns the new record. Only its handle is wrapped
                // here.
                NResult.Check(NETemplateAddRecord(owner.Handle, flags, out hRecord));
                GC.KeepAlive(owner);
                // Adding a record may grow the native capacity, so the managed list is resynced
                // before the wrapper is appended.
                UpdateCapacity();
                return Add(hRecord);
            }

            /// <summary>
            /// Adds an <see cref="NERecord"/> entry from memory to the collection
            /// </summary>
            /// <param name="buffer">A memory buffer length that contains packed NERecord.</param>
            /// <returns>The <see cref="NERecord"/> entry at the new index.</returns>
            /// <exception cref="NBiometricException">If an error occurred.</exception>
            public NERecord Add(byte[] buffer)
            {
                return Add(buffer, 0);
            }


            /// <summary>
            /// Adds an <see cref="NERecord"/> entry from memory to the collection
            /// </summary>
            /// <param name="buffer">A memory buffer length that contains packed NERecord.</param>
            /// <param name="flags">Flags that can be used to specify conditions for record unpacking. Use FlagReuseHandle to update record handle that was previously assigned to NERecord instance. If flags is zero, all components of record will be unpacked.</param>
            /// <returns>The <see cref="NERecord"/> entry at the new index.</returns>
            /// <exception cref="NBiometricException">If an error occurred.</exception>
            public  NERecord Add(byte[] buffer, uint flags)
            {
                if (buffer == null)
                {
                    throw new ArgumentNullException("buffer");
                }

                GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
                try
                {
                    IntPtr hRecord;
                    // The buffer is pinned for the duration of this call. The record is created
                    // inside the template, so the array does not need to stay pinned afterwards.
                    NResult.Check(NETemplateAddRecordFromMemory(owner.Handle, bufferHandle.AddrOfPinnedObject(), new UIntPtr((uint)buffer.Length), flags, out hRecord));
                    GC.KeepAlive(owner);
                    UpdateCapacity();
                    return Add(hRecord);
                }
                finally
                {
                    bufferHandle.Free();
                }
            }

            /// <summary>
            /// Creates <see cref="NERecord"/> that is a copy of specified record and adds to the collection.
            /// </summary>
            /// <param name="srcRecord">The source record to copy.</param>
            /// <returns>The <see cref="NERecord"/> entry at the new index.</returns>
            /// <exception cref="NBiometricException">If an error occurred.</exception>
            public NERecord AddCopy(NERecord srcRecord)
            {
                if (srcRecord == null)
                {
                    throw new ArgumentNullException("srcRecord");
                }

                IntPtr hRecord;
                // The source record is copied, not moved. It is kept alive until the copy has
                // finished and remains usable by its own holder.
                NResult.Check(NETemplateAddRecordCopy(owner.Handle, srcRecord.Handle, out hRecord));
                GC.KeepAlive(owner);
                GC.KeepAlive(srcRecord);
                UpdateCapacity();
                return Add(hRecord);
            }

            /// <summary>
            /// Gets or sets the number of elements the <see cref="RecordCollection"/> can store.
            /// </summary>
            /// <returns>The number of elements the <see cref="RecordCollection"/> can store.</returns>
            /// <exception cref="NBiometricException">If an error occurred.</exception>
            public int Capacity
            {
                get
                {
                    int capacity;
                    NResult.Check(NETemplateGetRecordCapacity(owner.Handle, out capacity));
                    GC.KeepAlive(owner);
                    return capacity;
                }
                set
                {
                    // The native template applies the capacity first, and the managed list then
                    // takes the value the native side reports.
                    NResult.Check(NETemplateSetRecordCapacity(owner.Handle, value));
                    GC.KeepAlive(owner);
                    UpdateCapacity();
                }
            }

            /// <summary>
            /// Gets the <see cref="NERecord"/> at the specified index.
            /// </summary>
            /// <param name="index">Index of <see cref="NERecord"/> to retrieve.</param>
            /// <returns>The <see cref="NERecord"/>.</returns>
            public NERecord this[int index]
            {
                get
                {
                    // The indexer is read-only. Changes go through Add, AddCopy, Remove and Clear
                    // so that the native template stays in step.
                    return (NERecord)InnerList[index];
                }
            }

            internal void Dispose()
            {
                // This detaches every wrapper without calling the native clear. The records are
                // released together with the template handle.
                ClearInternal();
                InnerList.Clear();
            }
        }
        #endregion Subclasses

		/// <summary>
		/// Maximum number of records that can be unpacked from a packed <see cref="NETemplate"/>.
		/// </summary>
		public const int MaxRecordCount = 255;
	
        /// <summary>
        /// Flag that allows to process only first record of the <see cref="NETemplate"/> during its unpacking.
        /// </summary>
        public const uint FlagProcessFirstRecordOnly = 0x0100;
    }
}
