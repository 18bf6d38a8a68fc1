using System;

namespace Neurotec
{
	/// <summary>
	/// Managed copy of a native info structure. When it owns the data, the native parts are
	/// released once through DisposeData; ResetData then drops the managed copy.
	/// </summary>
	public abstract class NInfo : NDisposable
	{
		private bool ownsData;

		protected NInfo(bool ownsData)
		{
			this.ownsData = ownsData;
		}

		protected abstract void DisposeData();

		protected abstract void ResetData();

		protected override void Dispose(bool disposing)
		{
			if (!IsDisposed)
			{
				if (ownsData) DisposeData();
				ResetData();
			}
			base.Dispose(disposing);
		}
	}
}
