/*
 * Wraps a native record header, copied into the sequential InfoData layout, and exposes its
 * version, size and header size as read-only properties. Each public property reads through Data,
 * so Check() runs before every field access. DisposeData hands the struct back to the native
 * NFRecordInfoDispose, and ResetData drops the managed reference.
 */
using System;
using System.Runtime.InteropServices;

namespace Neurotec.Biometrics
{
	#region NFRecordInfo

	public class NFRecordInfo : NInfo
	{
		#region Extern methods

		[DllImport("NTemplate.dll")]
		private static extern void NFRecordInfoDispose
		(
			[In][MarshalAs(UnmanagedType.LPStruct)] InfoData info
		);

		#endregion

		protected internal NFRecordInfo(InfoData data, bool ownsData) : base(ownsData)
		{
			this.data = data;
		}

		#region Private fields

		/* Data */
		private InfoData data;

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

		public ushort Size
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

		#endregion

		#region Data

		/// <summary>
		/// Field order and types must match the native layout, because Sequential marshaling copies
		/// the fields in declaration order.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		protected internal sealed class InfoData
		{
			internal Byte MajorVersion;
			internal Byte MinorVersion;
			internal UInt16 Size;
			internal Byte HeaderSize;

			public InfoData()
			{
			}
		}

		#endregion

		protected override void DisposeData()
		{
			NFRecordInfoDispose(data);
		}

		protected override void ResetData()
		{
			data = null;
		}
	}

	#endregion
}
