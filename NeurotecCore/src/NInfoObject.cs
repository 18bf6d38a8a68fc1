using System;
using System.Runtime.InteropServices;

namespace Neurotec
{
	/// <summary>
	/// Wrapper of a native data block read through a managed mirror class: UpdateData copies the
	/// block into the mirror; an owned block is freed once through FreeData.
	/// </summary>
	public abstract class NInfoObject : NDisposable
	{
		private IntPtr pData;
		private bool ownsData;

		protected NInfoObject(IntPtr pData, bool ownsData)
		{
			this.pData = pData;
			this.ownsData = ownsData;
		}

		protected IntPtr PData
		{
			get
			{
				Check();
				return pData;
			}
		}

		protected abstract void FreeData(IntPtr pData);

		protected abstract void ResetData();

		protected void UpdateData(object data)
		{
			Marshal.PtrToStructure(PData, data);
		}

		protected override void Dispose(bool disposing)
		{
			IntPtr p = pData;
			pData = IntPtr.Zero;
			if (!IsDisposed)
			{
				if (ownsData && p != IntPtr.Zero) FreeData(p);
				ResetData();
			}
			base.Dispose(disposing);
		}
	}
}
