using System;
using System.Runtime.InteropServices;
using System.Diagnostics.CodeAnalysis;

#if !MONOTOUCH && !ANDROID && !UNITY_IOS && !UNITY_ANDROID
#endif

namespace Neurotec.Biometrics
{
	#region public class NLRecord
	
	public class NLRecord : NObject, ICloneable
	{
		#region Name Mangling Natives

		[DllImport("NTemplate.dll")]
		private static extern int NLRecordGetMaxSize(UIntPtr featuresSize, out UIntPtr size);

		[DllImport("NTemplate.dll")]
		private static extern int NLRecordCheck(IntPtr buffer, UIntPtr bufferSize);

		[DllImport("NTemplate.dll")]
		private static extern int NLRecordGetQualityMem(IntPtr buffer, UIntPtr bufferSize, out byte value);

		[DllImport("NTemplate.dll")]
		private static extern int NLRecordCreate(uint flags, out IntPtr hRecord);

		[DllImport("NTemplate.dll")]
		private static extern int NLRecordCreateFromMemory(IntPtr buffer, UIntPtr bufferSize, uint flags, [Out, MarshalAs(UnmanagedType.LPStruct)] NLRecordInfo.InfoData info, out IntPtr hRecord);

		[DllImport("NTemplate.dll")]
		private static extern void NLRecordFree(IntPtr hRecord);

		[DllImport("NTemplate.dll")]
		private static extern int NLRecordClone(IntPtr hRecord, out IntPtr hClonedRecord);

		[DllImport("NTemplate.dll")]
		private static extern int NLRecordGetSize(IntPtr hRecord, uint flags, out UIntPtr size);

		[DllImport("NTemplate.dll")]
		private static extern int NLRecordSaveToMemory(IntPtr hRecord, IntPtr buffer, UIntPtr bufferSize, uint flags, out UIntPtr size);

		[DllImport("NTemplate.dll")]
		private static extern int NLRecordGetQuality(IntPtr hRecord, out byte value);

		[DllImport("NTemplate.dll")]
		private static extern int NLRecordSetQuality(IntPtr hRecord, byte value);

		#endregion

		#region Private Static Methodss
		
		private static IntPtr Create(uint flags)
		{
			IntPtr hRecord;
			NResult.Check(NLRecordCreate(flags, out hRecord));

			return hRecord;
		}
		
		private static IntPtr Create(IntPtr buffer, int bufferSize, uint flags, out NLRecordInfo info)
		{
			if (bufferSize < 0)
			{
				throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			}

			NLRecordInfo.InfoData infoData = new NLRecordInfo.InfoData();
			IntPtr hRecord;
			NResult.Check(NLRecordCreateFromMemory(buffer, new UIntPtr((uint)bufferSize), flags, infoData, out hRecord));

			info = new NLRecordInfo(infoData, true);
			return hRecord;
		}
		
		private static IntPtr Create(byte[] buffer, uint flags, out NLRecordInfo info)
		{
			if (buffer == null)
			{
				throw new ArgumentNullException("buffer");
			}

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

		private static IntPtr Create(IntPtr buffer, int bufferSize, uint flags)
		{
			if (bufferSize < 0)
			{
				throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			}

			IntPtr hRecord;
			NResult.Check(NLRecordCreateFromMemory(buffer, new UIntPtr((uint)bufferSize), flags, null, out hRecord));

			return hRecord;
		}

		private static IntPtr Create(byte[] buffer, uint flags)
		{
			if (buffer == null)
			{
				throw new ArgumentNullException("buffer");
			}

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

		public static int GetMaxSize(UIntPtr featuresSize)
		{
			UIntPtr size;
			NResult.Check(NLRecordGetMaxSize(featuresSize, out size));
			return (int)size.ToUInt32();
		}

		public static void Check(IntPtr buffer, int bufferSize)
		{
			if (bufferSize < 0)
			{
				throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			}

			NResult.Check(NLRecordCheck(buffer, new UIntPtr((uint)bufferSize)));
		}

		public static void Check(byte[] buffer)
		{
			if (buffer == null)
			{
				throw new ArgumentNullException("buffer");
			}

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

		public static byte GetQuality(IntPtr buffer, int bufferSize)
		{
			if (bufferSize < 0)
			{
				throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			}

			byte result;
			NResult.Check(NLRecordGetQualityMem(buffer, new UIntPtr((uint)bufferSize), out result));

			return result;
		}

		public static byte GetQuality(byte[] buffer)
		{
			if (buffer == null)
			{
				throw new ArgumentNullException("buffer");
			}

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
		
		#endregion
		
		#region Public Static Methods
		
		public static NLRecord FromHandle(IntPtr handle)
		{
			return FromHandle(handle, true);
		}

		public static NLRecord FromHandle(IntPtr handle, bool ownsHandle)
		{
			return new NLRecord(handle, ownsHandle);
		}
		#endregion

		protected NLRecord(IntPtr handle, bool ownsHandle)
			: base(handle, ownsHandle)
		{
		}

		public NLRecord()
			: this(0)
		{
		}

		public NLRecord(uint flags)
			: this(Create(flags), true)
		{
		}

		public NLRecord(IntPtr buffer, int bufferLength)
			: this(Create(buffer, bufferLength, 0), true)
		{
		}

		public NLRecord(IntPtr buffer, int bufferLength, uint flags)
			: this(Create(buffer, bufferLength, flags), true)
		{
		}

		public NLRecord(IntPtr buffer, int bufferLength, out NLRecordInfo info)
			: this(buffer, bufferLength, 0, out info)
		{
		}

		public NLRecord(IntPtr buffer, int bufferLength, uint flags, out NLRecordInfo info)
			: this(Create(buffer, bufferLength, flags, out info), true)
		{
		}
		
		public NLRecord(byte[] buffer)
			: this(Create(buffer, 0), true)
		{
		}
		
		public NLRecord(byte[] buffer, uint flags)
			: this(Create(buffer, flags), true)
		{
		}

		public NLRecord(byte[] buffer, out NLRecordInfo info)
			: this(buffer, 0, out info)
		{
		}

		public NLRecord(byte[] buffer, uint flags, out NLRecordInfo info)
			: this(Create(buffer, flags, out info), true)
		{
		}

		protected override void FreeHandle(IntPtr handle)
		{
			NLRecordFree(handle);
		}

		public int GetSize(uint flags)
		{
			UIntPtr size;
			NResult.Check(NLRecordGetSize(Handle, flags, out size));
			GC.KeepAlive(this);
			return (int)size.ToUInt32();
		}
		
		public int GetSize()
		{
			return GetSize(0);
		}

		public int Save(IntPtr buffer, int bufferSize, uint flags)
		{
			if (bufferSize < 0)
			{
				throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			}

			UIntPtr size;
			NResult.Check(NLRecordSaveToMemory(Handle, buffer, new UIntPtr((uint)bufferSize), flags, out size));

			GC.KeepAlive(this);

			return (int)(uint)size;
		}

		public int Save(byte[] buffer, uint flags)
		{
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

		public byte[] Save(uint flags)
		{
			int size = GetSize(flags);
			byte[] output = new byte[size];
			if (Save(output, flags) != size)
			{
				throw new Exception("Packed and calculated size of NLRecord do not match");
			}

			return output;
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

		public byte Quality
		{
			get
			{
				byte value;
				NResult.Check(NLRecordGetQuality(Handle, out value));
				GC.KeepAlive(this);
				return value;
			}

			set
			{
				NResult.Check(NLRecordSetQuality(Handle, value));
				GC.KeepAlive(this);
			}
			
		}

		public object Clone()
		{
			IntPtr hCloneRecord;
			NResult.Check(NLRecordClone(Handle, out hCloneRecord));
			GC.KeepAlive(this);
			return new NLRecord(hCloneRecord, true);
		}
	}

	#endregion

}
