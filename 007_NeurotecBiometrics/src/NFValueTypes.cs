using System;
using System.Runtime.InteropServices;

namespace Neurotec.Biometrics
{
	// Value types of fingerprint and iris records, laid out as the native template library reads
	// and writes them.

	/// <summary>Which optional values each minutia of a record holds (flags).</summary>
	[Flags]
	public enum NFMinutiaFormat
	{
		None = 0,
		HasQuality = 1,
		HasCurvature = 2,
		HasG = 4
	}

	/// <summary>The neighbor ridge counts a record holds.</summary>
	public enum NFRidgeCountsType
	{
		None = 0,
		FourNeighbors = 1,
		EightNeighbors = 2
	}

	/// <summary>Finger position (ANSI/NIST finger position codes).</summary>
	public enum NFPosition
	{
		Unknown = 0,
		RightThumb = 1,
		RightIndex = 2,
		RightMiddle = 3,
		RightRing = 4,
		RightLittle = 5,
		LeftThumb = 6,
		LeftIndex = 7,
		LeftMiddle = 8,
		LeftRing = 9,
		LeftLittle = 10
	}

	/// <summary>How the fingerprint impression was taken (ANSI/NIST impression codes).</summary>
	public enum NFImpressionType
	{
		LiveScanPlain = 0,
		LiveScanRolled = 1,
		NonliveScanPlain = 2,
		NonliveScanRolled = 3,
		Latent = 4,
		Swipe = 8
	}

	public enum NFPatternClass
	{
		Unknown = 0,
		PlainArch = 1,
		TentedArch = 2,
		RadialLoop = 3,
		UlnarLoop = 4,
		Whorl = 5
	}

	/// <summary>Sort order of minutiae.</summary>
	public enum NFMinutiaOrder
	{
		None = 0,
		CartesianXY = 1,
		CartesianYX = 2,
		Angle = 3
	}

	/// <summary>Which eye an iris record is of.</summary>
	public enum NEPosition
	{
		Unknown = 0,
		Right = 1,
		Left = 2
	}

	/// <summary>A minutia: position in pixels, direction (256 units a turn), type and optional values.</summary>
	[Serializable]
	[StructLayout(LayoutKind.Sequential)]
	public struct NFMinutia
	{
		public ushort X;
		public ushort Y;
		public byte Type;
		public byte Direction;
		public byte Quality;
		public byte Curvature;
		public byte G;
	}

	/// <summary>A neighbor of a minutia: its index and the ridge count between them.</summary>
	[Serializable]
	[StructLayout(LayoutKind.Sequential)]
	public struct NFMinutiaNeighbor
	{
		public int Index;
		public byte RidgeCount;
	}

	[Serializable]
	[StructLayout(LayoutKind.Sequential)]
	public struct NFCore
	{
		public ushort X;
		public ushort Y;
		public short Direction;
	}

	[Serializable]
	[StructLayout(LayoutKind.Sequential)]
	public struct NFDelta
	{
		public ushort X;
		public ushort Y;
		public short Direction1;
		public short Direction2;
		public short Direction3;
	}

	[Serializable]
	[StructLayout(LayoutKind.Sequential)]
	public struct NFDoubleCore
	{
		public ushort X;
		public ushort Y;
	}
}
