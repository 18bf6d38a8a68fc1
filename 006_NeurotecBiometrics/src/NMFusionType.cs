/*
 * Declares a serializable two-member enum whose values are fixed at 0 and 1.
 */
using System;

namespace Neurotec.Biometrics
{
	[Serializable]
	public enum NMFusionType
	{
		FuseAlways = 0,
		SelectByFaceThenFuse = 1
	}
}
