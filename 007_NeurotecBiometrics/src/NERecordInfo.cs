/*
 * Wraps a record descriptor struct that native code in NTemplate.dll fills in. Each public
 * property reads one field through Data, which calls Check() first. DisposeData passes the struct
 * to the native NERecordInfoDispose entry point, and ResetData drops the managed reference.
 */
using System.Runtime.InteropServices;

namespace Neurotec.Biometrics
{
	public class NERecordInfo : NInfo
	{
		protected internal NERecordInfo(InfoData data, bool ownsData) : base(ownsData)
		{
			this.data = data;
		}

		protected InfoData Data
		{
			get
			{
				Check();
				return data;
			}
		}

		[DllImport("NTemplate.dll", EntryPoint = "NERecordInfoDispose")]
		private static extern void NERecordInfoDispose([MarshalAs(UnmanagedType.LPStruct)] InfoData info);
		protected override void DisposeData()
		{
			NERecordInfoDispose(data);
		}

		protected override void ResetData()
		{
			data = null;
		}

		public byte MajorVersion { get { return Data.MajorVersion; } }
		public byte MinorVersion { get { return Data.MinorVersion; } }
		public ushort Size { get { return Data.Size; } }
		public byte HeaderSize { get { return Data.HeaderSize; } }

		private NERecordInfo.InfoData data;

		/// <summary>
		/// Fields are marshaled in declaration order, so their order and types must match the
		/// native struct layout.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		protected internal sealed class InfoData 
		{
			internal byte MajorVersion;
			internal byte MinorVersion;
			internal ushort Size;
			internal byte HeaderSize;
		}
	}
}
