/*
 * Declares an obsolete subclass that only passes its native pointer and ownership flag to
 * NfmMatchDetails.
 */
using System;

namespace Neurotec.Biometrics
{
	[Obsolete("Use the NfmMatchDetails instead.")]
	public class VfmMatchDetails : NfmMatchDetails
	{
		protected internal VfmMatchDetails(IntPtr pData, bool ownsData)
			: base(pData, ownsData)
		{
		}
	}
}
