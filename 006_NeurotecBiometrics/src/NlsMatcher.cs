/*
 * Wraps a second native matcher handle in the same way as the integer-scored matcher, but its
 * Verify and IdentifyNext report a double score. The constructor creates the handle, and
 * FreeHandle releases it. Verify compares two templates at once. Identification runs as
 * IdentifyStart with one template, IdentifyNext for each further template, and IdentifyEnd, with
 * optional NlsmMatchDetails either handed back newly owned or filled in place. Byte-array
 * overloads pin their arrays and defer to pointer overloads that reject negative sizes. Parameters
 * pass through NParameters with two shared delegates on the instance handle, or on IntPtr.Zero for
 * static access.
 */
using System;
using System.Runtime.InteropServices;

namespace Neurotec.Biometrics
{
	#region enum NlmSpeed

	/// <summary>
	/// Three speed levels with no Auto member, unlike NemSpeed; MatchingSpeed stores them as ints.
	/// </summary>
	public enum NlmSpeed
	{
		Low = 0,
		Medium = 1,
		High = 2
	}

	#endregion
	#region public class NlsMatcher

	public class NlsMatcher : NObject
	{
		#region parameter.part constants

		public const ushort PartNone = 0;
		public const ushort PartNlm = 1;

		#endregion

		#region static parameter constants

		/// <summary>
		/// Static parameter ids 10 to 13, passed with a part id to GetStaticParameter or
		/// GetParameter.
		/// </summary>
		public const ushort ParameterName = 10;
		public const ushort ParameterVersionHigh = 11;
		public const ushort ParameterVersionLow = 12;
		public const ushort ParameterCopyright = 13;

		#endregion

		#region part NLM parameter constants

		public const ushort ParameterMatchingThreshold = 100;

		#endregion

		#region private fields

		/// <summary>
		/// Single delegate instances over the native getter and setter, reused by every instance
		/// and static parameter call.
		/// </summary>
		protected static readonly NGetParameterWithPart getParameter = new NGetParameterWithPart(NlsmGetParameter);
		protected static readonly NSetParameterWithPart setParameter = new NSetParameterWithPart(NlsmSetParameter);

		#endregion

		#region constructors

		/// <summary>
		/// Create runs first, so a failing NlsmCreate throws before the object exists; true lets
		/// FreeHandle release the handle later.
		/// </summary>
		public NlsMatcher()
			: base(Create(), true)
		{
		}

		#endregion

		#region import/export API

		#region static functions

		[DllImport("NMatcher.dll", EntryPoint = "NlsmCopyParameters")]
		private static extern int NlsmCopyParameters(IntPtr hDstMatcher, IntPtr hSrcMatcher);

		public static void CopyParameters(NlsMatcher sourceMatcher, NlsMatcher destinationMatcher)
		{
			if (sourceMatcher == null) throw new ArgumentNullException("sourceMatcher");
			if (destinationMatcher == null) throw new ArgumentNullException("destinationMatcher");
			// The destination handle goes first to the native call, the opposite of this method's
			// parameter order.
			NResult.Check(NlsmCopyParameters(destinationMatcher.Handle, sourceMatcher.Handle));
			// Keeps both wrappers, and so both handles, alive until the native copy has finished.
			GC.KeepAlive(sourceMatcher);
			GC.KeepAlive(destinationMatcher);
		}

		public static object GetStaticParameter(ushort partId, ushort parameterId)
		{
			// IntPtr.Zero stands in for a matcher handle to reach parameters not bound to an
			// instance.
			return NParameters.GetValue(IntPtr.Zero, partId, parameterId, getParameter);
		}

		public static void SetStaticParameter(ushort partId, ushort parameterId, object value)
		{
			NParameters.SetValue(IntPtr.Zero, partId, parameterId, value, getParameter, setParameter);
		}

		#endregion

		#region NObject functions

		[DllImport("NMatcher.dll", EntryPoint = "NlsmCreate")]
		private static extern int NlsmCreate(out IntPtr hMatcher);

		private static IntPtr Create()
		{
			IntPtr ptr;
			NResult.Check(NlsmCreate(out ptr));
			return ptr;
		}

		[DllImport("NMatcher.dll", EntryPoint = "NlsmFree")]
		private static extern void NlsmFree(IntPtr hMatcher);

		protected override void FreeHandle(IntPtr handle)
		{
			NlsmFree(handle);
		}

		[DllImport("NMatcher.dll", EntryPoint = "NlsmReset")]
		private static extern int NlsmReset(IntPtr hMatcher);

		public void Reset()
		{
			NResult.Check(NlsmReset(Handle));
			// Keeps this wrapper alive until the native reset returns, so its handle can't be
			// freed mid-call.
			GC.KeepAlive(this);
		}

		#endregion

		#region verification

		/// <summary>
		/// A plain IntPtr details argument lets IntPtr.Zero mean no details; the next declaration
		/// maps the same entry point with an out pointer.
		/// </summary>
		[DllImport("NMatcher.dll", EntryPoint = "NlsmVerify")]
		private static extern int NlsmVerify(IntPtr hMatcher, IntPtr template1, UIntPtr template1Size, IntPtr template2, UIntPtr template2Size, IntPtr ppMatchDetails, out double score);

		public double Verify(IntPtr template1, int template1Size, IntPtr template2, int template2Size)
		{
			// A negative size would wrap when cast to uint, for example -1 into 4294967295, so it
			// is rejected first.
			if (template1Size < 0) throw new ArgumentOutOfRangeException("template1Size", "template1Size is less than zero");
			if (template2Size < 0) throw new ArgumentOutOfRangeException("template2Size", "template2Size is less than zero");
			double score;
			NResult.Check(NlsmVerify(Handle, template1, new UIntPtr((uint)template1Size), template2, new UIntPtr((uint)template2Size), IntPtr.Zero, out score));
			GC.KeepAlive(this);
			return score;
		}

		[DllImport("NMatcher.dll", EntryPoint = "NlsmVerify")]
		private static extern int NlsmVerify(IntPtr hMatcher, IntPtr template1, UIntPtr template1Size, IntPtr template2, UIntPtr template2Size, out IntPtr pMatchDetails, out double score);

		public double Verify(IntPtr template1, int template1Size, IntPtr template2, int template2Size, out NlsmMatchDetails matchDetails)
		{
			if (template1Size < 0) throw new ArgumentOutOfRangeException("template1Size", "template1Size is less than zero");
			if (template2Size < 0) throw new ArgumentOutOfRangeException("template2Size", "template2Size is less than zero");
			IntPtr pMatchDetails;
			double score;
			NResult.Check(NlsmVerify(Handle, template1, new UIntPtr((uint)template1Size), template2, new UIntPtr((uint)template2Size), out pMatchDetails, out score));
			GC.KeepAlive(this);
			// Only reached after NResult.Check passes, so a failing call leaves no wrapper; true
			// hands the native record's ownership to the caller's object.
			matchDetails = new NlsmMatchDetails(pMatchDetails, true);
			return score;
		}

		public double Verify(byte[] template1, byte[] template2)
		{
			if (template1 == null) throw new ArgumentNullException("template1");
			if (template2 == null) throw new ArgumentNullException("template2");
			// Pinning keeps both arrays at fixed addresses during the native call, and the finally
			// block unpins them even if Verify throws.
			GCHandle handle1 = GCHandle.Alloc(template1, GCHandleType.Pinned);
			GCHandle handle2 = GCHandle.Alloc(template2, GCHandleType.Pinned);
			try
			{
				return Verify(handle1.AddrOfPinnedObject(), template1.Length, handle2.AddrOfPinnedObject(), template2.Length);
			}
			finally
			{
				handle1.Free();
				handle2.Free();
			}
		}

		public double Verify(byte[] template1, byte[] template2, out NlsmMatchDetails matchDetails)
		{
			if (template1 == null) throw new ArgumentNullException("template1");
			if (template2 == null) throw new ArgumentNullException("template2");
			GCHandle handle1 = GCHandle.Alloc(template1, GCHandleType.Pinned);
			GCHandle handle2 = GCHandle.Alloc(template2, GCHandleType.Pinned);
			try
			{
				return Verify(handle1.AddrOfPinnedObject(), template1.Length, handle2.AddrOfPinnedObject(), template2.Length, out matchDetails);
			}
			finally
			{
				handle1.Free();
				handle2.Free();
			}
		}

		#endregion

		#region identification

		[DllImport("NMatcher.dll", EntryPoint = "NlsmIdentifyStart")]
		private static extern int NlsmIdentifyStart(IntPtr hMatcher, IntPtr templ, UIntPtr templSize, IntPtr ppMatchDetails);

		public void IdentifyStart(IntPtr template, int templateSize)
		{
			if (templateSize < 0) throw new ArgumentOutOfRangeException("templateSize", "templateSize is less than zero");
			// IntPtr.Zero asks for no details for this session.
			NResult.Check(NlsmIdentifyStart(Handle, template, new UIntPtr((uint)templateSize), IntPtr.Zero));
			GC.KeepAlive(this);
		}

		[DllImport("NMatcher.dll", EntryPoint = "NlsmIdentifyStart")]
		private static extern int NlsmIdentifyStart(IntPtr hMatcher, IntPtr templ, UIntPtr templSize, out IntPtr pMatchDetails);

		public void IdentifyStart(IntPtr template, int templateSize, out NlsmMatchDetails matchDetails)
		{
			if (templateSize < 0) throw new ArgumentOutOfRangeException("templateSize", "templateSize is less than zero");
			IntPtr pMatchDetails;
			NResult.Check(NlsmIdentifyStart(Handle, template, new UIntPtr((uint)templateSize), out pMatchDetails));
			GC.KeepAlive(this);
			// The new wrapper owns the record, which can then be passed to IdentifyNext to be
			// filled per candidate.
			matchDetails = new NlsmMatchDetails(pMatchDetails, true);
		}

		public void IdentifyStart(byte[] template)
		{
			if (template == null) throw new ArgumentNullException("template");
			GCHandle handle = GCHandle.Alloc(template, GCHandleType.Pinned);
			try
			{
				IdentifyStart(handle.AddrOfPinnedObject(), template.Length);
			}
			finally
			{
				handle.Free();
			}
		}

		public void IdentifyStart(byte[] template, out NlsmMatchDetails matchDetails)
		{
			if (template == null) throw new ArgumentNullException("template");
			GCHandle handle = GCHandle.Alloc(template, GCHandleType.Pinned);
			try
			{
				IdentifyStart(handle.AddrOfPinnedObject(), template.Length, out matchDetails);
			}
			finally
			{
				handle.Free();
			}
		}

		[DllImport("NMatcher.dll", EntryPoint = "NlsmIdentifyNext")]
		private static extern int NlsmIdentifyNext(IntPtr hMatcher, IntPtr templ, UIntPtr templSize, IntPtr pMatchDetails, out double score);

		public double IdentifyNext(IntPtr template, int templateSize)
		{
			return IdentifyNext(template, templateSize, null);
		}

		public double IdentifyNext(IntPtr template, int templateSize, NlsmMatchDetails matchDetails)
		{
			if (templateSize < 0) throw new ArgumentOutOfRangeException("templateSize", "templateSize is less than zero");
			double score;
			// The caller's details object is written in place through its PData, so one object can
			// serve all candidates; null sends IntPtr.Zero.
			NResult.Check(NlsmIdentifyNext(Handle, template, new UIntPtr((uint)templateSize), matchDetails == null ? IntPtr.Zero : matchDetails.PData, out score));
			GC.KeepAlive(this);
			// Update copies the newly written native record into the wrapper's managed state
			// before the score is returned.
			if (matchDetails != null) matchDetails.Update();
			return score;
		}

		public double IdentifyNext(byte[] template)
		{
			// null skips match details for this candidate.
			return IdentifyNext(template, null);
		}

		public double IdentifyNext(byte[] template, NlsmMatchDetails matchDetails)
		{
			if (template == null) throw new ArgumentNullException("template");
			GCHandle handle = GCHandle.Alloc(template, GCHandleType.Pinned);
			try
			{
				return IdentifyNext(handle.AddrOfPinnedObject(), template.Length, matchDetails);
			}
			finally
			{
				handle.Free();
			}
		}

		[DllImport("NMatcher.dll", EntryPoint = "NlsmIdentifyEnd")]
		private static extern int NlsmIdentifyEnd(IntPtr hMatcher);

		public void IdentifyEnd()
		{
			// Ends the identification session; a failing status becomes an exception through
			// NResult.Check.
			NResult.Check(NlsmIdentifyEnd(Handle));
			GC.KeepAlive(this);
		}

		#endregion

		#region parameters
		[DllImport("NMatcher.dll", EntryPoint = "NlsmGetParameter", CharSet = CharSet.Unicode)]
		private static extern int NlsmGetParameter(IntPtr hMatcher, ushort partId, uint parameterId, IntPtr pValue);

		public object GetParameter(ushort partId, ushort parameterId)
		{
			object value = NParameters.GetValue(Handle, partId, parameterId, getParameter);
			GC.KeepAlive(this);
			return value;
		}

		[DllImport("NMatcher.dll", EntryPoint = "NlsmSetParameter", CharSet = CharSet.Unicode)]
		private static extern int NlsmSetParameter(IntPtr hMatcher, ushort partId, uint parameterId, IntPtr pValue);

		public void SetParameter(ushort partId, ushort parameterId, object value)
		{
			NParameters.SetValue(Handle, partId, parameterId, value, getParameter, setParameter);
			GC.KeepAlive(this);
		}
		#endregion

		#endregion

		#region helper parameters

		#region  part NLM

		#region parameters

		public double MatchingThreshold
		{
			// Unboxing to double succeeds only if the stored value is a boxed double; an int would
			// raise InvalidCastException.
			get { return (double)GetParameter(PartNone, ParameterMatchingThreshold); }
			// value is boxed as a double here, so the parameter is written with the same type the
			// getter expects.
			set { SetParameter(PartNone, ParameterMatchingThreshold, value); }
		}

		public NlmSpeed MatchingSpeed
		{
			// The int read back is cast to NlmSpeed; values other than 0, 1 or 2 still cast,
			// giving an unnamed enum value.
			get { return (NlmSpeed)((int)GetParameter(PartNlm, NLMatcher.ParameterMatchingSpeed)); }
			// Sent as a plain int, for example High as 2.
			set { SetParameter(PartNlm, NLMatcher.ParameterMatchingSpeed, (int)value); }
		}

		#endregion

		#endregion
		#endregion
	}

	#endregion
}
