using System;
using System.IO;
using System.Runtime.InteropServices;

namespace Neurotec
{
	/// <summary>
	/// Lets native code read and write a managed Stream. The handle points to a native block of
	/// two function pointers (see NStream in stubs/native/NCore.h):
	/// int read(void *buffer, int count) returns the bytes read (0 at the end) or a negative code;
	/// int write(const void *buffer, int count) returns 0 or a negative code.
	/// </summary>
	public sealed class NStream : NObject
	{
		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		private delegate int ReadWriteCallback(IntPtr buffer, int count);

		private Stream stream;
		private bool ownsStream;
		private ReadWriteCallback read;
		private ReadWriteCallback write;

		private NStream(Stream stream, bool ownsStream)
			: base(Marshal.AllocHGlobal(2 * IntPtr.Size), true)
		{
			this.stream = stream;
			this.ownsStream = ownsStream;
			read = Read;
			write = Write;
			Marshal.WriteIntPtr(Handle, Marshal.GetFunctionPointerForDelegate(read));
			Marshal.WriteIntPtr(Handle, IntPtr.Size, Marshal.GetFunctionPointerForDelegate(write));
		}

		public static NStream FromStream(Stream stream, bool ownsStream)
		{
			if (stream == null) throw new ArgumentNullException("stream");
			return new NStream(stream, ownsStream);
		}

		private int Read(IntPtr buffer, int count)
		{
			try
			{
				byte[] bytes = new byte[count];
				int n = stream.Read(bytes, 0, count);
				Marshal.Copy(bytes, 0, buffer, n);
				return n;
			}
			catch (Exception)
			{
				return NResult.IO;
			}
		}

		private int Write(IntPtr buffer, int count)
		{
			try
			{
				byte[] bytes = new byte[count];
				Marshal.Copy(buffer, bytes, 0, count);
				stream.Write(bytes, 0, count);
				return NResult.Ok;
			}
			catch (Exception)
			{
				return NResult.IO;
			}
		}

		protected override void FreeHandle(IntPtr handle)
		{
			Marshal.FreeHGlobal(handle);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && ownsStream) stream.Dispose();
			base.Dispose(disposing);
		}
	}
}
