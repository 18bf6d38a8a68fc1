/*
 * Extends NFMatcher so that match details come back as VfmMatchDetails. It overrides
 * CreateMatchDetails, and because the base class builds every details object through that method,
 * each typed overload below can call the base overload and cast the result. The IdentifyNext
 * overloads cast the other way and call through base, reaching NFMatcher's versions rather than
 * themselves.
 */
using System;

namespace Neurotec.Biometrics
{
	[Obsolete("Use the NFMatcher instead.")]
	public class VFMatcher : NFMatcher
	{
		#region Mode
		/// <summary>
		/// This alias has the same value as the differently cased base-class mode constant.
		/// </summary>
		[Obsolete("Use the ModeAtmelFingerChip instead.")]
		public const uint ModeAtmelFingerchip = 900u;
		#endregion

		protected override NfmMatchDetails CreateMatchDetails(IntPtr pData, bool ownsData)
		{
			// Because every details object in the base class comes from here, the downcasts in the
			// overloads below succeed.
			return new VfmMatchDetails(pData, ownsData);
		}

		public int Verify(byte[] template1, byte[] template2, out VfmMatchDetails matchDetails)
		{
			NfmMatchDetails details;
			// An out argument must match exactly, so passing an NfmMatchDetails variable selects
			// the base overload and not this one.
			int score = Verify(template1, template2, out details);
			matchDetails = (VfmMatchDetails)details;
			return score;
		}

		public int Verify(IntPtr template1, int template1Size, IntPtr template2, int template2Size, out VfmMatchDetails matchDetails)
		{
			NfmMatchDetails details;
			int score = Verify(template1, template1Size, template2, template2Size, out details);
			matchDetails = (VfmMatchDetails)details;
			return score;
		}

		public void IdentifyStart(byte[] template, out VfmMatchDetails matchDetails)
		{
			NfmMatchDetails details;
			IdentifyStart(template, out details);
			matchDetails = (VfmMatchDetails)details;
		}

		public void IdentifyStart(IntPtr template, int templateSize, out VfmMatchDetails matchDetails)
		{
			NfmMatchDetails details;
			IdentifyStart(template, templateSize, out details);
			matchDetails = (VfmMatchDetails)details;
		}

		public int IdentifyNext(byte[] template, VfmMatchDetails matchDetails)
		{
			// The cast and base together route the call to NFMatcher's overload instead of back
			// into this method.
			return base.IdentifyNext(template, (NfmMatchDetails)matchDetails);
		}

		public int IdentifyNext(IntPtr template, int templateSize, VfmMatchDetails matchDetails)
		{
			return base.IdentifyNext(template, templateSize, (NfmMatchDetails)matchDetails);
		}

	}
}
