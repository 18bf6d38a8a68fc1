using System;

namespace Neurotec
{
	/// <summary>
	/// Common base of the wrappers of native objects (NObject) and native data blocks (NInfo,
	/// NInfoObject): disposes once, checks for use after disposal, and refuses to be disposed by
	/// the user while another object owns it (IsOwned), because that owner frees it.
	/// </summary>
	public abstract class NDisposable : MarshalByRefObject, IDisposable
	{
		private bool disposed;

		~NDisposable()
		{
			Dispose(false);
		}

		/// <summary>True while this object belongs to another object, which disposes it.</summary>
		protected virtual bool IsOwned
		{
			get { return false; }
		}

		protected bool IsDisposed
		{
			get { return disposed; }
		}

		public void Check()
		{
			if (disposed) throw new ObjectDisposedException(GetType().Name);
		}

		public void Dispose()
		{
			if (IsOwned) throw new InvalidOperationException("The object is owned by another object and is disposed with it");
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		protected virtual void Dispose(bool disposing)
		{
			disposed = true;
		}
	}
}
