/*
 * Adds nothing to NLMatcher and exists only under this obsolete name.
 */
using System;

namespace Neurotec.Biometrics
{
	[Obsolete("Use the NLMatcher instead.")]
	public class VLMatcher : NLMatcher
	{
	}
}
