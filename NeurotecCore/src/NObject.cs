using System;

namespace Neurotec
{
	/// <summary>
	/// Wrapper of a native object handle. When the wrapper owns the handle, it frees it exactly
	/// once, on Dispose or in the finalizer, through FreeHandle.
	/// </summary>
	public abstract class NObject : NDisposable
	{
		private IntPtr handle;
		private bool ownsHandle;

		protected NObject(IntPtr handle, bool ownsHandle)
		{
			this.handle = handle;
			this.ownsHandle = ownsHandle;
		}

		public IntPtr Handle
		{
			get
			{
				Check();
				return handle;
			}
		}

		protected abstract void FreeHandle(IntPtr handle);

		protected override void Dispose(bool disposing)
		{
			IntPtr h = handle;
			handle = IntPtr.Zero;
			if (ownsHandle && h != IntPtr.Zero) FreeHandle(h);
			base.Dispose(disposing);
		}
	}
}
