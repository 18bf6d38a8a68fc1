/*
 * Wraps a native top-level template header that holds optional pointers to finger, face and iris
 * sub-headers, and exposes each one as a typed info object or null. The constructor copies the
 * struct behind each non-zero pointer into a private subclass that records this object as its
 * owner. Property reads go through Check() first. On managed disposal, each sub-object's owner is
 * cleared and the sub-object is disposed. The fields are then nulled and the base disposal runs.
 */
using System;
using System.Runtime.InteropServices;

namespace Neurotec.Biometrics
{
	#region NTemplateInfo

	public class NTemplateInfo : NInfo
	{
		#region Extern methods

		[DllImport("NTemplate.dll")]
		private static extern void NTemplateInfoDispose
		(
			[In][MarshalAs(UnmanagedType.LPStruct)] InfoData info
		);

		#endregion

		protected internal NTemplateInfo(InfoData data, bool ownsData) : base(ownsData)
		{
			this.data = data;
			// A zero pointer means that modality is absent, so the matching property returns null
			// rather than an empty info object.
			fingersInfo = data.FingersInfo == IntPtr.Zero ? null : new FingersTemplateInfo(data.FingersInfo, this);
			facesInfo = data.FacesInfo == IntPtr.Zero ? null : new FacesTemplateInfo(data.FacesInfo, this);
			irisesInfo = data.IrisesInfo == IntPtr.Zero ? null : new IrisesTemplateInfo(data.IrisesInfo, this);
		}

		#region Private fields

		/* Data */
		private InfoData data;
		private FingersTemplateInfo fingersInfo;
		private FacesTemplateInfo facesInfo;
		private IrisesTemplateInfo irisesInfo;

		#endregion

		#region Protected properties

		protected InfoData Data
		{
			get
			{
				Check();
				return data;
			}
		}

		#endregion

		#region Public properties

		public byte MajorVersion
		{
			get
			{
				return Data.MajorVersion;
			}
		}

		public byte MinorVersion
		{
			get
			{
				return Data.MinorVersion;
			}
		}

		public uint Size
		{
			get
			{
				return Data.Size;
			}
		}

		public byte HeaderSize
		{
			get
			{
				return Data.HeaderSize;
			}
		}

		public NFTemplateInfo FingersInfo
		{
			get
			{
				Check();
				return fingersInfo;
			}
		}

		public NLTemplateInfo FacesInfo
		{
			get
			{
				Check();
				return facesInfo;
			}
		}

		public NETemplateInfo IrisesInfo
		{
			get
			{
				Check();
				return irisesInfo;
			}
		}

		#endregion

		#region Private classes

		/* Data */

		private sealed class FingersTemplateInfo : NFTemplateInfo
		{
			internal NTemplateInfo owner;

			/// <summary>
			/// Marshal.PtrToStructure copies the struct once here, so later changes in native
			/// memory are not seen by this object.
			/// </summary>
			private static InfoData Create(IntPtr data)
			{
				var info = new InfoData();
				Marshal.PtrToStructure(data, info);
				return info;
			}

			public FingersTemplateInfo(IntPtr data, NTemplateInfo owner) : base(Create(data), false)
			{
				this.owner = owner;
			}

			/// <summary>
			/// IsOwned is true while owner is set. The parent's Dispose clears owner before it
			/// disposes this object.
			/// </summary>
			protected override bool IsOwned { get { return owner != null; } }
		}

		private sealed class FacesTemplateInfo : NLTemplateInfo
		{
			internal NTemplateInfo owner;

			private static InfoData Create(IntPtr data)
			{
				var info = new InfoData();
				Marshal.PtrToStructure(data, info);
				return info;
			}

			public FacesTemplateInfo(IntPtr data, NTemplateInfo owner) : base(Create(data), false)
			{
				this.owner = owner;
			}

			protected override bool IsOwned { get { return owner != null; } }
		}

		private sealed class IrisesTemplateInfo : NETemplateInfo
		{
			internal NTemplateInfo owner;

			private static InfoData Create(IntPtr data)
			{
				var info = new InfoData();
				Marshal.PtrToStructure(data, info);
				return info;
			}

			public IrisesTemplateInfo(IntPtr data, NTemplateInfo owner) : base(Create(data), false)
			{
				this.owner = owner;
			}

			protected override bool IsOwned { get { return owner != null; } }
		}

		#endregion

		#region Data

		[StructLayout(LayoutKind.Sequential)]
		protected internal sealed class InfoData
		{
			internal Byte MajorVersion;
			internal Byte MinorVersion;
			internal UInt32 Size;
			internal Byte HeaderSize;
			/// <summary>
			/// Under Sequential layout these pointers follow HeaderSize at pointer-aligned offsets,
			/// so their positions differ between 32-bit and 64-bit processes.
			/// </summary>
			internal IntPtr FingersInfo = IntPtr.Zero;
			internal IntPtr FacesInfo = IntPtr.Zero;
			internal IntPtr IrisesInfo = IntPtr.Zero;

			public InfoData()
			{
			}
		}

		#endregion

		protected override void DisposeData()
		{
			NTemplateInfoDispose(data);
		}

		protected override void ResetData()
		{
			data = null;
		}

		protected override void Dispose(bool disposing)
		{
			// Sub-objects are touched only when disposing is true, and the null checks skip
			// modalities that were absent at construction.
			if (disposing)
			{
				if (fingersInfo != null)
				{
					fingersInfo.owner = null;
					fingersInfo.Dispose();
				}
				if (facesInfo != null)
				{
					facesInfo.owner = null;
					facesInfo.Dispose();
				}
				if (irisesInfo != null)
				{
					irisesInfo.owner = null;
					irisesInfo.Dispose();
				}
			}
			// The fields are nulled on both paths before base.Dispose runs, so this object stops
			// referencing the sub-objects whether or not they were disposed.
			fingersInfo = null;
			facesInfo = null;
			irisesInfo = null;
			base.Dispose(disposing);
		}
	}

	#endregion
}
