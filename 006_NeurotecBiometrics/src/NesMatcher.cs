/*
 * Wraps a native matcher handle created in the constructor and released through FreeHandle, and
 * offers template verification, staged identification and parameter access on it. Verify compares
 * two templates in one call and returns an integer score, and it can optionally hand back a newly
 * owned NesmMatchDetails. Identification is split into IdentifyStart with one template,
 * IdentifyNext once per further template with a score each time, and IdentifyEnd. The byte-array
 * overloads pin their arrays and forward to the pointer overloads, which reject negative sizes
 * before widening them to UIntPtr. Parameter reads and writes go through NParameters with the two
 * shared delegates, using the instance handle or IntPtr.Zero for the static variants.
 */
using System;
using System.Runtime.InteropServices;

namespace Neurotec.Biometrics
{
	#region enum NemSpeed

	/// <summary>
	/// Speed levels, stored as their int values in the matching-speed parameter by MatchingSpeed
	/// below.
	/// </summary>
	public enum NemSpeed
	{
		Low = 0,
		Medium = 1,
		High = 2,
		Auto = 3
	}

	#endregion
	#region public class NesMatcher

	public class NesMatcher : NObject
	{
		#region parameter.part constants

		public const ushort PartNone = 0;
		public const ushort PartNem = 1;

		#endregion

		#region part NEM parameter constants

		public const ushort ParameterMatchingThreshold = 100;

		#endregion

		#region private fields

		/// <summary>
		/// One delegate per native function, shared by the instance and static parameter methods,
		/// so NParameters reaches the native getter and setter without a new delegate per call.
		/// </summary>
		protected static readonly NGetParameterWithPart getParameter = new NGetParameterWithPart(NesmGetParameter);
		protected static readonly NSetParameterWithPart setParameter = new NSetParameterWithPart(NesmSetParameter);

		#endregion

		#region constructors

		/// <summary>
		/// Create runs before the base constructor, so a failing NesmCreate throws from
		/// NResult.Check and no object is built; true makes this object release the handle through
		/// FreeHandle.
		/// </summary>
		public NesMatcher()
			: base(Create(), true)
		{
		}

		#endregion

		#region import/export API

		#region static functions

		[DllImport("NMatcher.dll", EntryPoint = "NesmCopyParameters")]
		private static extern int NesmCopyParameters(IntPtr hDstMatcher, IntPtr hSrcMatcher);

		public static void CopyParameters(NesMatcher sourceMatcher, NesMatcher destinationMatcher)
		{
			if (sourceMatcher == null) throw new ArgumentNullException("sourceMatcher");
			if (destinationMatcher == null) throw new ArgumentNullException("destinationMatcher");
			// The native call takes the destination handle first and the source second, the
			// reverse of this method's parameter order.
			NResult.Check(NesmCopyParameters(destinationMatcher.Handle, sourceMatcher.Handle));
			// Both wrappers are kept alive until the native call returns, so neither handle can be
			// freed by a finalizer in the middle of the copy.
			GC.KeepAlive(sourceMatcher);
			GC.KeepAlive(destinationMatcher);
		}

		public static object GetStaticParameter(ushort partId, ushort parameterId)
		{
			// IntPtr.Zero in place of a matcher handle addresses parameters not tied to any
			// instance.
			return NParameters.GetValue(IntPtr.Zero, partId, parameterId, getParameter);
		}

		public static void SetStaticParameter(ushort partId, ushort parameterId, object value)
		{
			NParameters.SetValue(IntPtr.Zero, partId, parameterId, value, getParameter, setParameter);
		}

		#endregion

		#region NObject functions

		[DllImport("NMatcher.dll", EntryPoint = "NesmCreate")]
		private static extern int NesmCreate(out IntPtr hMatcher);

		private static IntPtr Create()
		{
			IntPtr ptr;
			NResult.Check(NesmCreate(out ptr));
			return ptr;
		}

		[DllImport("NMatcher.dll", EntryPoint = "NesmFree")]
		private static extern void NesmFree(IntPtr hMatcher);

		protected override void FreeHandle(IntPtr handle)
		{
			NesmFree(handle);
		}

		[DllImport("NMatcher.dll", EntryPoint = "NesmReset")]
		private static extern int NesmReset(IntPtr hMatcher);

		public void Reset()
		{
			NResult.Check(NesmReset(Handle));
			GC.KeepAlive(this);
		}

		#endregion

		#region verification

		/// <summary>
		/// Declared with a plain IntPtr details argument so that IntPtr.Zero can be passed when no
		/// details are wanted; the next declaration binds the same entry point with an out pointer.
		/// </summary>
		[DllImport("NMatcher.dll", EntryPoint = "NesmVerify")]
		private static extern int NesmVerify(IntPtr hMatcher, IntPtr template1, UIntPtr template1Size, IntPtr template2, UIntPtr template2Size, IntPtr ppMatchDetails, out int score);

		public int Verify(IntPtr template1, int template1Size, IntPtr template2, int template2Size)
		{
			// Negative sizes are rejected because the uint cast would wrap them, for example -2
			// into 4294967294.
			if (template1Size < 0) throw new ArgumentOutOfRangeException("template1Size", "template1Size is less than zero");
			if (template2Size < 0) throw new ArgumentOutOfRangeException("template2Size", "template2Size is less than zero");
			int score;
			NResult.Check(NesmVerify(Handle, template1, new UIntPtr((uint)template1Size), template2, new UIntPtr((uint)template2Size), IntPtr.Zero, out score));
			GC.KeepAlive(this);
			return score;
		}

		[DllImport("NMatcher.dll", EntryPoint = "NesmVerify")]
		private static extern int NesmVerify(IntPtr hMatcher, IntPtr template1, UIntPtr template1Size, IntPtr template2, UIntPtr template2Size, out IntPtr pMatchDetails, out int score);

		public int Verify(IntPtr template1, int template1Size, IntPtr template2, int template2Size, out NesmMatchDetails matchDetails)
		{
			if (template1Size < 0) throw new ArgumentOutOfRangeException("template1Size", "template1Size is less than zero");
			if (template2Size < 0) throw new ArgumentOutOfRangeException("template2Size", "template2Size is less than zero");
			IntPtr pMatchDetails;
			int score;
			NResult.Check(NesmVerify(Handle, template1, new UIntPtr((uint)template1Size), template2, new UIntPtr((uint)template2Size), out pMatchDetails, out score));
			GC.KeepAlive(this);
			// Built only after NResult.Check succeeded, so on failure the out argument is never
			// assigned and no wrapper holds the pointer; true gives the caller's object ownership
			// of the record.
			matchDetails = new NesmMatchDetails(pMatchDetails, true);
			return score;
		}

		public int Verify(byte[] template1, byte[] template2)
		{
			if (template1 == null) throw new ArgumentNullException("template1");
			if (template2 == null) throw new ArgumentNullException("template2");
			// Both arrays stay pinned across the native call so their addresses remain fixed; the
			// finally block unpins them on success and on exceptions alike.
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

		public int Verify(byte[] template1, byte[] template2, out NesmMatchDetails matchDetails)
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

		[DllImport("NMatcher.dll", EntryPoint = "NesmIdentifyStart")]
		private static extern int NesmIdentifyStart(IntPtr hMatcher, IntPtr templ, UIntPtr templSize, IntPtr ppMatchDetails);

		public void IdentifyStart(IntPtr template, int templateSize)
		{
			if (templateSize < 0) throw new ArgumentOutOfRangeException("templateSize", "templateSize is less than zero");
			// IntPtr.Zero asks for no details for this session.
			NResult.Check(NesmIdentifyStart(Handle, template, new UIntPtr((uint)templateSize), IntPtr.Zero));
			GC.KeepAlive(this);
		}

		[DllImport("NMatcher.dll", EntryPoint = "NesmIdentifyStart")]
		private static extern int NesmIdentifyStart(IntPtr hMatcher, IntPtr templ, UIntPtr templSize, out IntPtr pMatchDetails);

		public void IdentifyStart(IntPtr template, int templateSize, out NesmMatchDetails matchDetails)
		{
			if (templateSize < 0) throw new ArgumentOutOfRangeException("templateSize", "templateSize is less than zero");
			IntPtr pMatchDetails;
			NResult.Check(NesmIdentifyStart(Handle, template, new UIntPtr((uint)templateSize), out pMatchDetails));
			GC.KeepAlive(this);
			// The returned wrapper owns the record that later IdentifyNext calls can fill when it
			// is passed back to them.
			matchDetails = new NesmMatchDetails(pMatchDetails, true);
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

		public void IdentifyStart(byte[] template, out NesmMatchDetails matchDetails)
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

		[DllImport("NMatcher.dll", EntryPoint = "NesmIdentifyNext")]
		private static extern int NesmIdentifyNext(IntPtr hMatcher, IntPtr templ, UIntPtr templSize, IntPtr pMatchDetails, out int score);

		public int IdentifyNext(IntPtr template, int templateSize)
		{
			return IdentifyNext(template, templateSize, null);
		}

		public int IdentifyNext(IntPtr template, int templateSize, NesmMatchDetails matchDetails)
		{
			if (templateSize < 0) throw new ArgumentOutOfRangeException("templateSize", "templateSize is less than zero");
			int score;
			// An existing details object is filled in place through its PData, so one object can
			// be reused for every candidate; null passes IntPtr.Zero and skips details.
			NResult.Check(NesmIdentifyNext(Handle, template, new UIntPtr((uint)templateSize), matchDetails == null ? IntPtr.Zero : matchDetails.PData, out score));
			GC.KeepAlive(this);
			// The native call changed the record behind the wrapper, so Update refreshes its
			// managed copy before the caller reads it.
			if (matchDetails != null) matchDetails.Update();
			return score;
		}

		public int IdentifyNext(byte[] template)
		{
			// null means no details are collected for this candidate.
			return IdentifyNext(template, null);
		}

		public int IdentifyNext(byte[] template, NesmMatchDetails matchDetails)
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

		[DllImport("NMatcher.dll", EntryPoint = "NesmIdentifyEnd")]
		private static extern int NesmIdentifyEnd(IntPtr hMatcher);

		public void IdentifyEnd()
		{
			// Closes the session opened by IdentifyStart; NResult.Check throws if the native side
			// reports a failure.
			NResult.Check(NesmIdentifyEnd(Handle));
			GC.KeepAlive(this);
		}

		#endregion

		#region parameters

		[DllImport("NMatcher.dll", EntryPoint = "NesmGetParameter", CharSet = CharSet.Unicode)]
		private static extern int NesmGetParameter(IntPtr hMatcher, ushort partId, uint parameterId, IntPtr pValue);

		public object GetParameter(ushort partId, ushort parameterId)
		{
			object value = NParameters.GetValue(Handle, partId, parameterId, getParameter);
			GC.KeepAlive(this);
			return value;
		}

		[DllImport("NMatcher.dll", EntryPoint = "NesmSetParameter", CharSet = CharSet.Unicode)]
		private static extern int NesmSetParameter(IntPtr hMatcher, ushort partId, uint parameterId, IntPtr pValue);

		public void SetParameter(ushort partId, ushort parameterId, object value)
		{
			NParameters.SetValue(Handle, partId, parameterId, value, getParameter, setParameter);
			GC.KeepAlive(this);
		}

		#endregion

		#endregion

		#region helper parameters

		#region  part NEM

		#region parameters

		public int MatchingThreshold
		{
			// GetParameter returns a boxed value, and this unboxing cast succeeds only when that
			// value is an int; otherwise an InvalidCastException is thrown.
			get { return (int)GetParameter(PartNone, ParameterMatchingThreshold); }
			set { SetParameter(PartNone, ParameterMatchingThreshold, value); }
		}

		public NemSpeed MatchingSpeed
		{
			// The stored int is cast to NemSpeed; an int outside 0 to 3 still casts and gives an
			// unnamed enum value.
			get { return (NemSpeed)((int)GetParameter(PartNem, NEMatcher.ParameterMatchingSpeed)); }
			// The enum is converted to int before boxing so the parameter receives a plain
			// integer; for example, Auto is sent as 3.
			set { SetParameter(PartNem, NEMatcher.ParameterMatchingSpeed, (int)value); }
		}

		#endregion

		#endregion
		#endregion
	}

	#endregion
}
