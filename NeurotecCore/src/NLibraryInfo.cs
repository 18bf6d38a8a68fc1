using System;
using System.Runtime.InteropServices;

namespace Neurotec
{
	public delegate int NLibraryInfoGetter(NLibraryInfo value);

	/// <summary>
	/// Version of a native library. The class is blittable, so the native GetInfo call fills
	/// the pinned object in place.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public sealed class NLibraryInfo
	{
		public int MajorVersion;
		public int MinorVersion;

		public static NLibraryInfo Retrieve(NLibraryInfoGetter getInfo)
		{
			NLibraryInfo value = new NLibraryInfo();
			NResult.Check(getInfo(value));
			return value;
		}
	}
}
