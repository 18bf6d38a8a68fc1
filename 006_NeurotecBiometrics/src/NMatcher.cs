/*
 * Wraps a native matcher handle that NMCreate produces and the NObject base holds, with FreeHandle
 * returning it to NMFree; every instance call passes the inherited Handle and then keeps the
 * wrapper alive until the native call returns. Verify compares two templates and returns a score,
 * optionally wrapping the native details pointer in NMMatchDetails. IdentifyStart sends one
 * template, each IdentifyNext call sends another and returns its score, and IdentifyEnd takes only
 * the handle. Byte array overloads pin their arrays and delegate to the pointer overloads.
 * Settings go through NParameters with one shared pair of native getter and setter delegates,
 * either per instance or with a zero handle, and the typed properties are casts over GetParameter
 * and SetParameter.
 */
using System;
using System.Runtime.InteropServices;

namespace Neurotec.Biometrics
{
	public class NMatcher : NObject
	{
		#region Constants

		/// <summary>
		/// Every extern in this class binds to this library name; NfsMatcher reuses the constant,
		/// so both classes call into the same native library.
		/// </summary>
		public const string DllName = "NMatcher.dll";

		/// <summary>
		/// Part ids choose which component a parameter belongs to; PartNone addresses the matcher
		/// itself, as the MatchingThreshold, FusionType and FacesMatchingThreshold properties do.
		/// </summary>
		public const ushort PartNone = 0;
		public const ushort PartFingers = 10;
		public const ushort PartFaces = 20;
		public const ushort PartIrises = 30;

		public const ushort ParameterName = 10;
		public const ushort ParameterVersionHigh = 11;
		public const ushort ParameterVersionLow = 12;
		public const ushort ParameterCopyright = 13;
		public const ushort ParameterMatchingThreshold = 100;
		public const ushort ParameterFusionType = 200;
		public const ushort ParameterFacesMatchingThreshold = 210;

		#endregion

		/// <summary>
		/// NLibraryInfo.Retrieve calls this and supplies the object for the native side to fill.
		/// </summary>
		[DllImport(DllName, CharSet = CharSet.Unicode)]
		private static extern int NMGetInfo(NLibraryInfo value);

		[DllImport(DllName)]
		private static extern bool NMIsRegistered();

		[DllImport(DllName)]
		private static extern int NMCopyParameters(IntPtr hDstMatcher, IntPtr hSrcMatcher);

		[DllImport(DllName)]
		private static extern int NMCreate(out IntPtr hMatcher);

		[DllImport(DllName)]
		private static extern int NMReset(IntPtr hMatcher);
		[DllImport(DllName)]
		private static extern void NMFree(IntPtr hMatcher);
		/// <summary>
		/// The two NMVerify overloads differ only in the details slot: a plain pointer that lets
		/// callers pass IntPtr.Zero, or an out pointer that the native call writes.
		/// </summary>
		[DllImport(DllName)]
		private static extern int NMVerify(IntPtr hMatcher, IntPtr template1, UIntPtr template1Size, IntPtr template2, UIntPtr template2Size, IntPtr ppMatchDetails, out int score);
		[DllImport(DllName)]
		private static extern int NMVerify(IntPtr hMatcher, IntPtr template1, UIntPtr template1Size, IntPtr template2, UIntPtr template2Size, out IntPtr pMatchDetails, out int score);
		[DllImport(DllName)]
		private static extern int NMIdentifyStart(IntPtr hMatcher, IntPtr templ, UIntPtr templSize, IntPtr ppMatchDetails);
		[DllImport(DllName)]
		private static extern int NMIdentifyStart(IntPtr hMatcher, IntPtr templ, UIntPtr templSize, out IntPtr pMatchDetails);
		/// <summary>
		/// Unlike NMIdentifyStart, the details argument here is an existing buffer passed by value,
		/// which IdentifyNext takes from NMMatchDetails.PData.
		/// </summary>
		[DllImport(DllName)]
		private static extern int NMIdentifyNext(IntPtr hMatcher, IntPtr templ, UIntPtr templSize, IntPtr pMatchDetails, out int score);
		[DllImport(DllName)]
		private static extern int NMIdentifyEnd(IntPtr hMatcher);

		[DllImport(DllName, CharSet = CharSet.Unicode)]
		private static extern int NMGetParameter(IntPtr hMatcher, ushort partId, uint parameterId, IntPtr pValue);

		[DllImport(DllName, CharSet = CharSet.Unicode)]
		private static extern int NMSetParameter(IntPtr hMatcher, ushort partId, uint parameterId, IntPtr pValue);

		/// <summary>
		/// Built once and shared by instance and static parameter access; NParameters receives
		/// these delegates rather than the extern methods themselves.
		/// </summary>
		protected static readonly NGetParameterWithPart getParameter = new NGetParameterWithPart(NMGetParameter);
		protected static readonly NSetParameterWithPart setParameter = new NSetParameterWithPart(NMSetParameter);

		/// <summary>
		/// Called while evaluating the base constructor argument, so NResult.Check handles the
		/// create result before the base constructor runs.
		/// </summary>
		private static IntPtr Create()
		{
			IntPtr handle;
			NResult.Check(NMCreate(out handle));
			return handle;
		}

		#region Public static methods

		public static NLibraryInfo GetInfo()
		{
			return NLibraryInfo.Retrieve(NMGetInfo);
		}

		public static void CopyParameters(NMatcher sourceMatcher, NMatcher destinationMatcher)
		{
			if (sourceMatcher == null) throw new ArgumentNullException("sourceMatcher");
			if (destinationMatcher == null) throw new ArgumentNullException("destinationMatcher");
			// The native call takes the destination first, so the arguments are swapped relative
			// to this method's parameters.
			NResult.Check(NMCopyParameters(destinationMatcher.Handle, sourceMatcher.Handle));
			// Keeps both wrappers reachable until here, so neither can be collected while its
			// Handle is still in use by the native copy.
			GC.KeepAlive(sourceMatcher);
			GC.KeepAlive(destinationMatcher);
		}

		/// <summary>
		/// Passes IntPtr.Zero instead of an instance Handle, so the value read is not tied to any
		/// NMatcher object; SetStaticParameter does the same for writes.
		/// </summary>
		public static object GetStaticParameter(ushort partId, ushort parameterId)
		{
			return NParameters.GetValue(IntPtr.Zero, partId, parameterId, getParameter);
		}

		public static void SetStaticParameter(ushort partId, ushort parameterId, object value)
		{
			NParameters.SetValue(IntPtr.Zero, partId, parameterId, value, getParameter, setParameter);
		}
		#endregion

		#region Constructors

		public static bool IsRegistered
		{
			get
			{
				return NMIsRegistered();
			}
		}

		public NMatcher()
			: base(Create(), true)
		{
		}

		#endregion

		/// <summary>
		/// Receives the handle that Create produced and passes it straight to NMFree.
		/// </summary>
		protected override void FreeHandle(IntPtr handle)
		{
			NMFree(handle);
		}

		#region Public methods

		public void Reset()
		{
			NResult.Check(NMReset(Handle));
			// Keeps this wrapper reachable until the native call has returned; the same pattern
			// follows every instance call that uses Handle.
			GC.KeepAlive(this);
		}

		public int Verify(IntPtr template1, int template1Size, IntPtr template2, int template2Size)
		{
			// The casts below wrap negative values in an unchecked context, so a size of -1 would
			// otherwise reach the native side as 4294967295.
			if (template1Size < 0) throw new ArgumentOutOfRangeException("template1Size", "template1Size is less than zero");
			if (template2Size < 0) throw new ArgumentOutOfRangeException("template2Size", "template2Size is less than zero");
			int score;
			// IntPtr.Zero fills the details slot, so this overload hands over no details pointer
			// and returns only the score.
			NResult.Check(NMVerify(Handle, template1, new UIntPtr((uint)template1Size), template2, new UIntPtr((uint)template2Size), IntPtr.Zero, out score));
			GC.KeepAlive(this);
			return score;
		}

		public int Verify(IntPtr template1, int template1Size, IntPtr template2, int template2Size, out NMMatchDetails matchDetails)
		{
			if (template1Size < 0) throw new ArgumentOutOfRangeException("template1Size", "template1Size is less than zero");
			if (template2Size < 0) throw new ArgumentOutOfRangeException("template2Size", "template2Size is less than zero");
			IntPtr ptr;
			int score;
			NResult.Check(NMVerify(Handle, template1, new UIntPtr((uint)template1Size), template2, new UIntPtr((uint)template2Size), out ptr, out score));
			GC.KeepAlive(this);
			// ptr is wrapped only after NResult.Check has passed, so a failed call throws before
			// any NMMatchDetails is built.
			matchDetails = new NMMatchDetails(ptr, true);
			return score;
		}

		public int Verify(byte[] template1, byte[] template2)
		{
			if (template1 == null) throw new ArgumentNullException("template1");
			if (template2 == null) throw new ArgumentNullException("template2");
			// Pinning keeps the garbage collector from moving either array while native code reads
			// it through AddrOfPinnedObject; the finally block unpins both even when Verify
			// throws.
			GCHandle template1Handle = GCHandle.Alloc(template1, GCHandleType.Pinned);
			GCHandle template2Handle = GCHandle.Alloc(template2, GCHandleType.Pinned);
			try
			{
				// Array lengths are never negative, so the size checks in the pointer overload
				// always pass on this path.
				return Verify(template1Handle.AddrOfPinnedObject(), template1.Length, template2Handle.AddrOfPinnedObject(), template2.Length);
			}
			finally
			{
				template1Handle.Free();
				template2Handle.Free();
			}
		}

		public int Verify(byte[] template1, byte[] template2, out NMMatchDetails matchDetails)
		{
			if (template1 == null) throw new ArgumentNullException("template1");
			if (template2 == null) throw new ArgumentNullException("template2");
			GCHandle template1Handle = GCHandle.Alloc(template1, GCHandleType.Pinned);
			GCHandle template2Handle = GCHandle.Alloc(template2, GCHandleType.Pinned);
			try
			{
				return Verify(template1Handle.AddrOfPinnedObject(), template1.Length, template2Handle.AddrOfPinnedObject(), template2.Length, out matchDetails);
			}
			finally
			{
				template1Handle.Free();
				template2Handle.Free();
			}
		}

		public void IdentifyStart(IntPtr template, int templateSize)
		{
			if (templateSize < 0) throw new ArgumentOutOfRangeException("templateSize", "templateSize is less than zero");
			// IntPtr.Zero fills the details slot, mirroring the score-only Verify overload.
			NResult.Check(NMIdentifyStart(Handle, template, new UIntPtr((uint)templateSize), IntPtr.Zero));
			GC.KeepAlive(this);
		}

		public void IdentifyStart(IntPtr template, int templateSize, out NMMatchDetails matchDetails)
		{
			if (templateSize < 0) throw new ArgumentOutOfRangeException("templateSize", "templateSize is less than zero");
			IntPtr ptr;
			NResult.Check(NMIdentifyStart(Handle, template, new UIntPtr((uint)templateSize), out ptr));
			GC.KeepAlive(this);
			matchDetails = new NMMatchDetails(ptr, true);
		}

		public void IdentifyStart(byte[] template)
		{
			if (template == null) throw new ArgumentNullException("template");
			GCHandle templateHandle = GCHandle.Alloc(template, GCHandleType.Pinned);
			try
			{
				IdentifyStart(templateHandle.AddrOfPinnedObject(), template.Length);
			}
			finally
			{
				templateHandle.Free();
			}
		}

		public void IdentifyStart(byte[] template, out NMMatchDetails matchDetails)
		{
			if (template == null) throw new ArgumentNullException("template");
			GCHandle templateHandle = GCHandle.Alloc(template, GCHandleType.Pinned);
			try
			{
				IdentifyStart(templateHandle.AddrOfPinnedObject(), template.Length, out matchDetails);
			}
			finally
			{
				templateHandle.Free();
			}
		}

		/// <summary>
		/// Forwards with null details, which the three-argument overload turns into IntPtr.Zero.
		/// </summary>
		public int IdentifyNext(IntPtr template, int templateSize)
		{
			return IdentifyNext(template, templateSize, null);
		}

		public int IdentifyNext(IntPtr template, int templateSize, NMMatchDetails matchDetails)
		{
			if (templateSize < 0) throw new ArgumentOutOfRangeException("templateSize", "templateSize is less than zero");
			int score;
			// When a details object is given, its PData buffer is handed to the native call to
			// write into; a null details object is sent as IntPtr.Zero.
			NResult.Check(NMIdentifyNext(Handle, template, new UIntPtr((uint)templateSize), matchDetails == null ? IntPtr.Zero : matchDetails.PData, out score));
			GC.KeepAlive(this);
			// Update is called only after NResult.Check passes, so a failed call throws before the
			// details object is touched.
			if (matchDetails != null) matchDetails.Update();
			return score;
		}

		public int IdentifyNext(byte[] template)
		{
			return IdentifyNext(template, null);
		}

		public int IdentifyNext(byte[] template, NMMatchDetails matchDetails)
		{
			if (template == null) throw new ArgumentNullException("template");
			GCHandle templateHandle = GCHandle.Alloc(template, GCHandleType.Pinned);
			try
			{
				return IdentifyNext(templateHandle.AddrOfPinnedObject(), template.Length, matchDetails);
			}
			finally
			{
				templateHandle.Free();
			}
		}

		public void IdentifyEnd()
		{
			NResult.Check(NMIdentifyEnd(Handle));
			GC.KeepAlive(this);
		}

		public object GetParameter(ushort partId, ushort parameterId)
		{
			// Uses the same delegates as GetStaticParameter but with this instance's Handle, so
			// the value belongs to this matcher.
			object result = NParameters.GetValue(Handle, partId, parameterId, getParameter);
			GC.KeepAlive(this);
			return result;
		}

		public void SetParameter(ushort partId, ushort parameterId, object value)
		{
			NParameters.SetValue(Handle, partId, parameterId, value, getParameter, setParameter);
			GC.KeepAlive(this);
		}

		public int MatchingThreshold
		{
			// The int cast unboxes, so the getter throws InvalidCastException unless NParameters
			// returns a boxed int; the setter boxes the int it receives.
			get { return (int)GetParameter(PartNone, ParameterMatchingThreshold); }
			set { SetParameter(PartNone, ParameterMatchingThreshold, value); }
		}

		public NMFusionType FusionType
		{
			// Stored as an int: the getter unboxes to int before converting to NMFusionType, and
			// the setter converts the enum to int before boxing, so SetParameter never sees an
			// enum-typed object.
			get { return (NMFusionType)(int)GetParameter(PartNone, ParameterFusionType); }
			set { SetParameter(PartNone, ParameterFusionType, (int)value); }
		}

		public double FacesMatchingThreshold
		{
			// Unboxed as double; a value boxed as any other type makes the getter throw
			// InvalidCastException.
			get { return (double)GetParameter(PartNone, ParameterFacesMatchingThreshold); }
			set { SetParameter(PartNone, ParameterFacesMatchingThreshold, value); }
		}

		/// <summary>
		/// These two properties address a part with PartFingers and take their parameter ids from
		/// NfsMatcher, so the ids must stay in step with that class.
		/// </summary>
		public int FingersMinMatchedFingerCount
		{
			get { return (int)GetParameter(PartFingers, NfsMatcher.ParameterMinMatchedFingerCount); }
			set { SetParameter(PartFingers, NfsMatcher.ParameterMinMatchedFingerCount, value); }
		}

		public int FingersMinMatchedFingerCountThreshold
		{
			get { return (int)GetParameter(PartFingers, NfsMatcher.ParameterMinMatchedFingerCountThreshold); }
			set { SetParameter(PartFingers, NfsMatcher.ParameterMinMatchedFingerCountThreshold, value); }
		}

		/// <summary>
		/// This property and the four after it address parts by literal numbers and take parameter
		/// ids from NFMatcher, NLMatcher and NEMatcher; each getter unboxes, so the boxed value
		/// must be exactly the cast type.
		/// </summary>
		public byte FingersNfmMaximalRotation
		{
			get { return (byte)GetParameter(11, NFMatcher.ParameterMaximalRotation); }
			set { SetParameter(11, NFMatcher.ParameterMaximalRotation, value); }
		}

		public NfmSpeed FingersNfmMatchingSpeed
		{
			get { return (NfmSpeed)(int)GetParameter(11, NFMatcher.ParameterMatchingSpeed); }
			set { SetParameter(11, NFMatcher.ParameterMatchingSpeed, (int)value); }
		}

		public uint FingersNfmMode
		{
			get { return (uint)GetParameter(11, NFMatcher.ParameterMode); }
			set { SetParameter(11, NFMatcher.ParameterMode, value); }
		}

		public NlmSpeed FacesNlmMatchingSpeed
		{
			get { return (NlmSpeed)(int)GetParameter(21, NLMatcher.ParameterMatchingSpeed); }
			set { SetParameter(21, NLMatcher.ParameterMatchingSpeed, (int)value); }
		}

		public NemSpeed IrisesNemMatchingSpeed
		{
			get { return (NemSpeed)(int)GetParameter(31, NEMatcher.ParameterMatchingSpeed); }
			set { SetParameter(31, NEMatcher.ParameterMatchingSpeed, (int)value); }
		}

		#endregion
	}
}
