using System;

namespace Neurotec.Biometrics
{
	/// <summary>
	/// Values are fixed numeric codes and must not be renumbered.
	/// </summary>
	[Serializable]
	public enum NMFusionType
	{
		FuseAlways = 0,
		SelectByFaceThenFuse = 1
	}

	/// <summary>
	/// Codes match the other speed enums: 0, 128 and 256.
	/// </summary>
	[Serializable]
	public enum NemSpeed
	{
		Low = 0,
		Medium = 128,
		High = 256
	}
}
