/*
 * Wraps one native camera handle from the CameraMan library in a managed object, and defines the
 * frame size and rate record exchanged with that library. A Camera is built internally from a
 * handle and reads its ID once. Every later call that touches native code first runs Check, which
 * throws ObjectDisposedException once the handle has been cleared. The owning manager clears it
 * through OnCameraManDisposed, after which only ID and ToString keep working. The boolean
 * parameter properties route through GetParameter and SetParameter, which hand the handle and the
 * cached delegates to NParameters.
 */
using System;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Text;
using Neurotec.Images;

namespace Neurotec.Cameras
{
	#region CameraVideoFormat

	#region [public] struct CameraVideoFormat

	/// <summary>
	/// Field order and types form the sequential layout that PtrToStructure and the native video
	/// format calls read and write, so reordering or retyping the fields changes what is
	/// marshalled.
	/// </summary>
	[Serializable]
	public struct CameraVideoFormat
	{
		#region Private fields

		private int frameWidth;
		private int frameHeight;
		private float frameRate;

		#endregion

		#region Public properties

		public int FrameWidth
		{
			get
			{
				return this.frameWidth;
			}

			set
			{
				this.frameWidth = value;
			}
		}

		public int FrameHeight
		{
			get
			{
				return this.frameHeight;
			}

			set
			{
				this.frameHeight = value;
			}
		}

		public float FrameRate
		{
			get
			{
				return this.frameRate;
			}

			set
			{
				this.frameRate = value;
			}
		}

		#endregion
	}

	#endregion

	#endregion

	#region [public] class Camera : MarshalByRefObject

	public class Camera : MarshalByRefObject
	{
		#region Public constants

		/// <summary>
		/// Native parameter ids that the boolean properties below pass to GetParameter and
		/// SetParameter.
		/// </summary>
		public const ushort ParameterMirrorHorizontal = 10200;
		public const ushort ParameterMirrorVertical = 10201;
		public const ushort ParameterAutomaticSettings = 10301;

		#endregion

		#region Private fields

		private ISynchronizeInvoke synInvoke;
		private IntPtr handle;

		private string id;

		#endregion

		#region Private delegates

		/// <summary>
		/// Created once per type, so each parameter call hands NParameters the same delegate
		/// instances over the native get and set entry points.
		/// </summary>
		private static readonly NGetParameter getParameter = CameraGetParameter;
		private static readonly NSetParameter setParameter = CameraSetParameter;

		#endregion

		#region Private P/Invoke declarations

		[DllImport("CameraMan.dll", CharSet = CharSet.Unicode)]
		private static extern int CameraGetID(IntPtr hCamera, StringBuilder value);

		[DllImport("CameraMan.dll", CharSet = CharSet.Unicode)]
		private static extern int CameraGetParameter(IntPtr hCamera, uint parameterId, IntPtr pValue);

		[DllImport("CameraMan.dll", CharSet = CharSet.Unicode)]
		private static extern int CameraSetParameter(IntPtr hCamera, uint parameterId, IntPtr pValue);

		[DllImport("CameraMan.dll")]
		private static extern int CameraGetAvailableVideoFormats(IntPtr hCamera, out int videoFormatCount, out IntPtr videoFormats);

		[DllImport("CameraMan.dll")]
		private static extern int CameraGetVideoFormat(IntPtr hCamera, out CameraVideoFormat videoFormat);

		[DllImport("CameraMan.dll")]
		private static extern int CameraSetVideoFormat(IntPtr hCamera, [In] ref CameraVideoFormat videoFormat);

		[DllImport("CameraMan.dll")]
		private static extern int CameraIsCapturing(IntPtr hCamera, out bool value);

		[DllImport("CameraMan.dll")]
		private static extern int CameraStartCapturing(IntPtr hCamera);

		[DllImport("CameraMan.dll")]
		private static extern int CameraStopCapturing(IntPtr hCamera);

		[DllImport("CameraMan.dll")]
		private static extern int CameraGetCurrentFrame(IntPtr hCamera, out IntPtr hImage);

		#endregion

		#region Internal constructors

		internal Camera(IntPtr handle, ISynchronizeInvoke synInvoke)
		{
			this.synInvoke = synInvoke;
			this.handle = handle;

			// Two-call pattern: with a null buffer the native call returns the needed length,
			// which is checked for an error code before it sizes the builder that the second call
			// fills.
			int valueSize = CameraGetID(handle, null);
			NResult.Check(valueSize);
			StringBuilder sb = new StringBuilder(valueSize);
			NResult.Check(CameraGetID(handle, sb));
			this.id = sb.ToString();
		}

		#endregion

		#region Private methods

		private void Check()
		{
			if (this.handle == IntPtr.Zero)
			{
				throw new ObjectDisposedException(null);
			}
		}

		#endregion

		#region Internal methods

		/// <summary>
		/// Clearing the handle is the only way a Camera becomes disposed; nothing native is
		/// released here.
		/// </summary>
		internal void OnCameraManDisposed()
		{
			this.handle = IntPtr.Zero;
		}

		#endregion

		#region Public methods

		#region [public] override string ToString()

		/// <summary>
		/// Returns the cached ID, so unlike most members it still works after the manager has been
		/// disposed.
		/// </summary>
		public override string ToString()
		{
			return this.ID;
		}

		#endregion

		#region [public] CameraVideoFormat[] GetAvailableVideoFormats()

		public CameraVideoFormat[] GetAvailableVideoFormats()
		{
			Check();
			int count;
			IntPtr ptr;
			// Handle re-runs Check, and GC.KeepAlive keeps this Camera reachable until the native
			// call has returned.
			NResult.Check(CameraGetAvailableVideoFormats(this.Handle, out count, out ptr));
			GC.KeepAlive(this);

			CameraVideoFormat[] result = new CameraVideoFormat[count];
			IntPtr videoFormatPtr = ptr;
			// Walks the native array by struct size: with count 3 and a 12-byte struct, elements
			// are read at ptr, ptr+12 and ptr+24. The whole block is then released with
			// NCore.Free.
			for (int i = 0; i != count; i++)
			{
				result[i] = (CameraVideoFormat)Marshal.PtrToStructure(videoFormatPtr, typeof(CameraVideoFormat));
				videoFormatPtr = new IntPtr(videoFormatPtr.ToInt64() + Marshal.SizeOf(typeof(CameraVideoFormat)));
			}

			NCore.Free(ptr);
			return result;
		}

		#endregion

		#region [public] void StartCapturing()

		public void StartCapturing()
		{
			Check();
			NResult.Check(CameraStartCapturing(this.handle));
		}

		#endregion

		#region [public] void StopCapturing()

		public void StopCapturing()
		{
			Check();
			NResult.Check(CameraStopCapturing(this.handle));
		}

		#endregion

		#region [public] NImage GetCurrentFrame()

		public NImage GetCurrentFrame()
		{
			Check();
			IntPtr imageHandle;
			NResult.Check(CameraGetCurrentFrame(this.handle, out imageHandle));
			return NImage.FromHandle(imageHandle);
		}

		#endregion

		#region [public] object GetParameter(ushort parameterId)

		public object GetParameter(ushort parameterId)
		{
			Check();
			return NParameters.GetValue(this.handle, parameterId, getParameter);
		}

		#endregion

		#region [public] void SetParameter(ushort parameterId, object value)

		public void SetParameter(ushort parameterId, object value)
		{
			Check();
			NParameters.SetValue(this.handle, parameterId, value, getParameter, setParameter);
		}

		#endregion

		#endregion

		#region Public properties

		public IntPtr Handle
		{
			get
			{
				Check();
				return this.handle;
			}
		}

		public string ID
		{
			get
			{
				return this.id;
			}
		}

		public bool IsCapturing
		{
			get
			{
				// Asked of the native side on every read rather than tracked locally.
				Check();
				bool value;
				NResult.Check(CameraIsCapturing(this.handle, out value));
				return value;
			}
		}

		public bool MirrorHorizontal
		{
			get
			{
				// The boxed value is unboxed directly, so a result that is not a bool throws
				// InvalidCastException.
				return (bool)GetParameter(ParameterMirrorHorizontal);
			}
			set
			{
				SetParameter(ParameterMirrorHorizontal, value);
			}
		}

		public bool MirrorVertical
		{
			get
			{
				return (bool)GetParameter(ParameterMirrorVertical);
			}
			set
			{
				SetParameter(ParameterMirrorVertical, value);
			}
		}

		public bool AutomaticSettings
		{
			get
			{
				return (bool)GetParameter(ParameterAutomaticSettings);
			}

			set
			{
				SetParameter(ParameterAutomaticSettings, value);
			}
		}

		public CameraVideoFormat VideoFormat
		{
			get
			{
				Check();
				CameraVideoFormat result;
				NResult.Check(CameraGetVideoFormat(this.handle, out result));
				return result;
			}

			set
			{
				Check();
				// Because of [In] on the parameter, the native call does not copy changes back
				// into value.
				NResult.Check(CameraSetVideoFormat(this.handle, ref value));
			}
		}

		#endregion
	}

	#endregion
}
