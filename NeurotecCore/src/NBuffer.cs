using System;

namespace Neurotec
{
	/// <summary>A block of native memory handed over by a native library; freed with NCore.Free.</summary>
	public sealed class NBuffer : NObject
	{
		private readonly UIntPtr size;

		private NBuffer(IntPtr ptr, UIntPtr size)
			: base(ptr, true)
		{
			this.size = size;
		}

		public static NBuffer Wrap(IntPtr ptr, UIntPtr size)
		{
			return new NBuffer(ptr, size);
		}

		public UIntPtr Size
		{
			get
			{
				Check();
				return size;
			}
		}

		protected override void FreeHandle(IntPtr handle)
		{
			NCore.Free(handle);
		}
	}
}
