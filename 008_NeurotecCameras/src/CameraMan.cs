using System;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Collections;

namespace Neurotec.Cameras
{
	/// <summary>
	/// Represents a manager of DirectShow capable devices.
	/// </summary>
	/// <remarks>
	/// CameraMan provides functionality to use DirectShow devices through <see cref="Neurotec.Cameras.Camera"/> object.
	/// Cameras are organized into a collection - <see cref="CameraMan.CameraCollection"/> class instance, and could be accessed
	/// through <see cref="Neurotec.Cameras.CameraMan.Cameras"/> property. Each camera has unique identifier - <see cref="Neurotec.Cameras.Camera.ID"/> property,
	/// therefore cameras could be acquired by id, or index from the collection. The collection class have an indexer functionality
	/// with some string or integer parameter.<seealso cref="Neurotec.Cameras.CameraMan.CameraCollection"/>
	/// </remarks>
	public sealed class CameraMan : MarshalByRefObject, IDisposable
	{
		/// <summary>
		/// The camera man library name.
		/// </summary>
		public const string DllName = "CameraMan.dll";

		[DllImport(DllName, CharSet=CharSet.Unicode)]
		static extern int CameraManGetInfo(NLibraryInfo value);

		[DllImport(DllName)]
		static extern int CameraManInitialize();

		[DllImport(DllName)]
		static extern void CameraManUninitialize();

		/// <summary>
		/// Retrieves CameraMan library information.
		/// </summary>
		/// <returns>Retrieved information.</returns>
		public static NLibraryInfo GetInfo()
		{
			// The native query is passed as a delegate for NLibraryInfo to invoke.
			return NLibraryInfo.Retrieve(CameraManGetInfo);
		}

		internal static ArrayList cameraMans = new ArrayList();

		/// <summary>
		/// Represents a collection of cameras managed by <c>CameraMan</c> object.
		/// </summary>
		[Serializable]
		public sealed class CameraCollection : ReadOnlyCollectionBase
		{
			[DllImport(DllName)]
			static extern int CameraManGetCameraCount(out int value);

			[DllImport(DllName)]
			static extern int CameraManGetCamera(int index, out IntPtr value);

			[DllImport(DllName, CharSet=CharSet.Unicode)]
			static extern int CameraManGetCameraByID(string id, out IntPtr value);

			CameraMan owner;

			internal CameraCollection(CameraMan owner)
			{
				this.owner = owner;
				int count;
				NResult.Check(CameraManGetCameraCount(out count));
				for (int i = 0; i != count; i++)
				{
					IntPtr handle;
					NResult.Check(CameraManGetCamera(i, out handle));
					// Each camera gets the owner's synInvoke, so its events are marshaled to that
					// object's thread. A count of zero leaves the collection empty.
					this.InnerList.Add(new Camera(handle, owner.synInvoke));
				}
			}

			internal Camera Add(string id)
			{
				lock (InnerList.SyncRoot)
				{
					IntPtr handle;
					// No duplicate check is made. Adding an ID that is already present creates a
					// second entry, and IndexOf(string) keeps returning the first one.
					NResult.Check(CameraManGetCameraByID(id, out handle));
					Camera camera = new Camera(handle, owner.synInvoke);
					InnerList.Add(camera);
					return camera;
				}
			}

			internal Camera Remove(string id)
			{
				lock (InnerList.SyncRoot)
				{
					// An unknown ID gives -1 here, which makes the indexer below throw
					// ArgumentOutOfRangeException.
					int index = IndexOf(id);
					Camera camera = (Camera)InnerList[index];
					InnerList.RemoveAt(index);
					return camera;
				}
			}

			internal int IndexOf(IntPtr handle)
			{
				int count = InnerList.Count;
				for (int i = 0; i != count; i++)
				{
					// This is a linear scan that returns the first camera whose handle matches, or
					// -1 when none does.
					if (((Camera)InnerList[i]).Handle == handle) return i;
				}
				return -1;
			}

			/// <summary>Gets the camera object with the given handle.</summary>
			/// <param name="handle">The handle of the camera to be searched for.</param>
			/// <value>The camera object with the given handle. If the camera is not found,
			/// <c>null</c> is returned.</value>
			public Camera this[IntPtr handle]
			{
				get
				{
					int index = IndexOf(handle);
					if (index != -1)
					{
						return (Camera)InnerList[index];
					}
					else
					{
						return null;
					}
				}
			}

			/// <summary>Searches for the specified camera ID and returns the zero-based index of the first occurrence within the collection.</summary>
			/// <param name="id">The camera ID to be searched for.</param>
			/// <returns>The zero-based index of the first occurrence value within the entire collection, if found; otherwise, -1.</returns>
			public int IndexOf(string id)
			{
				int count = InnerList.Count;
				for (int i = 0; i != count; i++)
				{
					// The string == operator compares ordinally and case-sensitively.
					if (((Camera)InnerList[i]).ID == id) return i;
				}
				return -1;
			}

			/// <overloads>Returns the camera at the given index</overloads>
			/// <summary>Gets the camera object at the given index.
			/// </summary>
			/// <value>
			/// The camera object under the given index. If the index does not exist,
			/// the ArgumentOutOfRangeException exception is thrown.
			/// </value>
			/// <exception cref="ArgumentOutOfRangeException">The index does not exist in the collection.
			/// </exception>
			public Camera this[int index]
			{
				get
				{
					return (Camera)InnerList[index];
				}
			}

			/// <summary>Gets the camera object with the given camera id.
			/// </summary>
			/// <value>The camera object identified by the given id. If the camera is not found,
			/// <c>null</c> is returned.</value>
			public Camera this[string id]
			{
				get
				{
					int index = IndexOf(id);
					if (index != -1)
					{
						return (Camera)InnerList[index];
					}
					else
					{
						return null;
					}
				}
			}
		}

		ISynchronizeInvoke synInvoke;
		CameraCollection cameras;
		bool disposed;

		/// <summary>
		/// Initializes a new instance of the <c>CameraMan</c> class with default
		/// capture parameters.
		/// </summary>
		/// <param name="synInvoke">An <see cref="System.ComponentModel.ISynchronizeInvoke"/> object to use
		/// for marshaling events. The wanted ability of the object is to execute a method on the thread
		/// that created it.</param>
		/// <remarks>
		/// For example, in WinForms, pass an underlying <see cref="System.Windows.Forms.Form"/> or
		/// <see cref="System.Windows.Forms.Control"/> object as the <paramref name="synInvoke"/>
		/// argument.
		/// </remarks>
		public CameraMan(ISynchronizeInvoke synInvoke)
		{
			// The native library must be initialized before the collection below queries the
			// camera count.
			NResult.Check(CameraManInitialize());
			this.synInvoke = synInvoke;
			disposed = false;
			cameras = null;
			// synInvoke is assigned above because the collection hands it to every Camera it
			// creates. If building the collection throws, cameras stays null and the instance is
			// never registered.
			this.cameras = new CameraCollection(this);
			cameraMans.Add(this);
		}

		~CameraMan()
		{
			Dispose();
		}

		/// <summary>
		/// Gets the collection of cameras managed by the <c>CameraMan</c> object.
		/// </summary>
		public CameraCollection Cameras
		{
			get
			{
				// After Dispose the collection is no longer handed out.
				if (disposed) throw new ObjectDisposedException(null);
				return cameras;
			}
		}

		/// <summary>
		/// Notifies the managed cameras and releases the native library.
		/// </summary>
		public void Dispose()
		{
			if (!disposed)
			{
				// Removing the instance from cameraMans first drops the static reference that
				// otherwise keeps it reachable.
				if (cameraMans != null) cameraMans.Remove(this);
				if (cameras != null)
				{
					int count = cameras.Count;
					for (int i = 0; i != count; i++)
					{
						cameras[i].OnCameraManDisposed();
					}
					// Every camera is notified before the native library is uninitialized. This
					// call is reached only when the collection was built, so a failed construction
					// skips it.
					CameraManUninitialize();
				}
				disposed = true;
			}
		}
	}
}
