using System;
using System.Runtime.InteropServices;

namespace Neurotec.Biometrics
{
	/// <summary>A pair of indices, such as a minutia of one template mated with one of the other.</summary>
	[Serializable]
	[StructLayout(LayoutKind.Sequential)]
	public struct NIndexPair
	{
		public int Index1;
		public int Index2;
	}
}
