/*
 * Wraps a second kind of native matcher handle in the same shape as NMatcher: NfsmCreate makes the
 * handle for the NObject base, FreeHandle returns it to NfsmFree, and each instance call passes
 * Handle and then keeps the wrapper alive until the native call returns. Verify compares two
 * templates and returns a score, optionally wrapping the native details pointer in
 * NfsmMatchDetails. IdentifyStart sends one template, IdentifyNext scores each further template in
 * turn, and IdentifyEnd closes the sequence. Byte array overloads pin their arrays and call the
 * pointer overloads. Parameters go through NParameters with native getter and setter delegates,
 * and the typed properties split into settings at PartNone and settings of the PartNfm component.
 */
using System;
using System.Runtime.InteropServices;

namespace Neurotec.Biometrics
{
	public class NfsMatcher : NObject
	{
		#region Constants

		/// <summary>
		/// PartNone addresses this matcher's own settings; PartNfm addresses the component whose
		/// parameter ids come from NFMatcher.
		/// </summary>
		public const ushort PartNone = 0;
		public const ushort PartNfm = 1;

		public const ushort ParameterName = 10;
		public const ushort ParameterVersionHigh = 11;
		public const ushort ParameterVersionLow = 12;
		public const ushort ParameterCopyright = 13;
		public const ushort ParameterMatchingThreshold = 100;
		/// <summary>
		/// NMatcher reuses these two ids under its PartFingers part, so changing them also changes
		/// what NMatcher's finger-count properties address.
		/// </summary>
		public const ushort ParameterMinMatchedFingerCount = 201;
		public const ushort ParameterMinMatchedFingerCountThreshold = 202;

		#endregion

		/// <summary>
		/// Bound to NMatcher.DllName, so this class loads from the same native library as NMatcher;
		/// the destination handle comes first.
		/// </summary>
		[DllImport(NMatcher.DllName)]
		private static extern int NfsmCopyParameters(IntPtr hDstMatcher, IntPtr hSrcMatcher);

		[DllImport(NMatcher.DllName)]
		private static extern int NfsmCreate(out IntPtr hMatcher);

		[DllImport(NMatcher.DllName)]
		private static extern void NfsmFree(IntPtr hMatcher);
		[DllImport(NMatcher.DllName)]
		private static extern int NfsmReset(IntPtr hMatcher);
		/// <summary>
		/// The two NfsmVerify overloads differ only in the details slot: a plain pointer that
		/// accepts IntPtr.Zero, or an out pointer that the native call writes.
		/// </summary>
		[DllImport(NMatcher.DllName)]
		private static extern int NfsmVerify(IntPtr hMatcher, IntPtr template1, UIntPtr template1Size, IntPtr template2, UIntPtr template2Size, IntPtr ppMatchDetails, out int score);
		[DllImport(NMatcher.DllName)]
		private static extern int NfsmVerify(IntPtr hMatcher, IntPtr template1, UIntPtr template1Size, IntPtr template2, UIntPtr template2Size, out IntPtr pMatchDetails, out int score);
		[DllImport(NMatcher.DllName)]
		private static extern int NfsmIdentifyStart(IntPtr hMatcher, IntPtr templ, UIntPtr templSize, IntPtr ppMatchDetails);
		[DllImport(NMatcher.DllName)]
		private static extern int NfsmIdentifyStart(IntPtr hMatcher, IntPtr templ, UIntPtr templSize, out IntPtr pMatchDetails);
		/// <summary>
		/// The details argument is an existing buffer taken from NfsmMatchDetails.PData, not an out
		/// pointer.
		/// </summary>
		[DllImport(NMatcher.DllName)]
		private static extern int NfsmIdentifyNext(IntPtr hMatcher, IntPtr templ, UIntPtr templSize, IntPtr pMatchDetails, out int score);
		[DllImport(NMatcher.DllName)]
		private static extern int NfsmIdentifyEnd(IntPtr hMatcher);

		[DllImport(NMatcher.DllName, CharSet = CharSet.Unicode)]
		private static extern int NfsmGetParameter(IntPtr hMatcher, ushort partId, uint parameterId, IntPtr pValue);

		[DllImport(NMatcher.DllName, CharSet = CharSet.Unicode)]
		private static extern int NfsmSetParameter(IntPtr hMatcher, ushort partId, uint parameterId, IntPtr pValue);

		/// <summary>
		/// Created once for the class; both instance and static parameter access hand these to
		/// NParameters.
		/// </summary>
		protected static readonly NGetParameterWithPart getParameter = new NGetParameterWithPart(NfsmGetParameter);
		protected static readonly NSetParameterWithPart setParameter = new NSetParameterWithPart(NfsmSetParameter);

		/// <summary>
		/// Called while evaluating the base constructor argument, so NResult.Check handles the
		/// NfsmCreate result before the base constructor runs.
		/// </summary>
		private static IntPtr Create()
		{
			IntPtr handle;
			NResult.Check(NfsmCreate(out handle));
			return handle;
		}

		#region Public static methods

		public static void CopyParameters(NfsMatcher sourceMatcher, NfsMatcher destinationMatcher)
		{
			if (sourceMatcher == null) throw new ArgumentNullException("sourceMatcher");
			if (destinationMatcher == null) throw new ArgumentNullException("destinationMatcher");
			// The arguments are swapped here because the native call takes the destination first.
			NResult.Check(NfsmCopyParameters(destinationMatcher.Handle, sourceMatcher.Handle));
			// Both wrappers stay reachable until the native copy returns, so neither Handle can be
			// reclaimed during it.
			GC.KeepAlive(sourceMatcher);
			GC.KeepAlive(destinationMatcher);
		}

		/// <summary>
		/// Uses a zero handle, so the read is not bound to any NfsMatcher instance.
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

		public NfsMatcher()
			: base(Create(), true)
		{
		}

		#endregion

		/// <summary>
		/// Receives the handle that Create produced and passes it only to NfsmFree, which pairs
		/// with NfsmCreate and not with NMatcher's create function.
		/// </summary>
		protected override void FreeHandle(IntPtr handle)
		{
			NfsmFree(handle);
		}

		#region Public methods

		public void Reset()
		{
			NResult.Check(NfsmReset(Handle));
			GC.KeepAlive(this);
		}

		public int Verify(IntPtr template1, int template1Size, IntPtr template2, int template2Size)
		{
			// A negative int cast to uint would wrap, so -1 would become 4294967295; negative
			// sizes are rejected before the casts.
			if (template1Size < 0) throw new ArgumentOutOfRangeException("template1Size", "template1Size is less than zero");
			if (template2Size < 0) throw new ArgumentOutOfRangeException("template2Size", "template2Size is less than zero");
			int score;
			NResult.Check(NfsmVerify(Handle, template1, new UIntPtr((uint)template1Size), template2, new UIntPtr((uint)template2Size), IntPtr.Zero, out score));
			GC.KeepAlive(this);
			return score;
		}

		public int Verify(IntPtr template1, int template1Size, IntPtr template2, int template2Size, out NfsmMatchDetails matchDetails)
		{
			if (template1Size < 0) throw new ArgumentOutOfRangeException("template1Size", "template1Size is less than zero");
			if (template2Size < 0) throw new ArgumentOutOfRangeException("template2Size", "template2Size is less than zero");
			IntPtr ptr;
			int score;
			// ptr is read only after NResult.Check passes, and it is then wrapped so the caller
			// gets an NfsmMatchDetails instead of a raw pointer.
			NResult.Check(NfsmVerify(Handle, template1, new UIntPtr((uint)template1Size), template2, new UIntPtr((uint)template2Size), out ptr, out score));
			GC.KeepAlive(this);
			matchDetails = new NfsmMatchDetails(ptr, true);
			return score;
		}

		public int Verify(byte[] template1, byte[] template2)
		{
			if (template1 == null) throw new ArgumentNullException("template1");
			if (template2 == null) throw new ArgumentNullException("template2");
			// Both arrays are pinned so their addresses stay valid during the native call; the
			// finally block unpins them whether or not Verify throws.
			GCHandle template1Handle = GCHandle.Alloc(template1, GCHandleType.Pinned);
			GCHandle template2Handle = GCHandle.Alloc(template2, GCHandleType.Pinned);
			try
			{
				return Verify(template1Handle.AddrOfPinnedObject(), template1.Length, template2Handle.AddrOfPinnedObject(), template2.Length);
			}
			finally
			{
				template1Handle.Free();
				template2Handle.Free();
			}
		}

		public int Verify(byte[] template1, byte[] template2, out NfsmMatchDetails matchDetails)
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
			// IntPtr.Zero goes in the details slot, so this overload produces no details object.
			NResult.Check(NfsmIdentifyStart(Handle, template, new UIntPtr((uint)templateSize), IntPtr.Zero));
			GC.KeepAlive(this);
		}

		public void IdentifyStart(IntPtr template, int templateSize, out NfsmMatchDetails matchDetails)
		{
			if (templateSize < 0) throw new ArgumentOutOfRangeException("templateSize", "templateSize is less than zero");
			IntPtr ptr;
			NResult.Check(NfsmIdentifyStart(Handle, template, new UIntPtr((uint)templateSize), out ptr));
			GC.KeepAlive(this);
			matchDetails = new NfsmMatchDetails(ptr, true);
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

		public void IdentifyStart(byte[] template, out NfsmMatchDetails matchDetails)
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

		public int IdentifyNext(IntPtr template, int templateSize)
		{
			// Forwards with null details, which the three-argument overload sends as IntPtr.Zero.
			return IdentifyNext(template, templateSize, null);
		}

		public int IdentifyNext(IntPtr template, int templateSize, NfsmMatchDetails matchDetails)
		{
			if (templateSize < 0) throw new ArgumentOutOfRangeException("templateSize", "templateSize is less than zero");
			int score;
			// With matchDetails null, IntPtr.Zero is passed; otherwise the native call receives
			// the object's PData buffer.
			NResult.Check(NfsmIdentifyNext(Handle, template, new UIntPtr((uint)templateSize), matchDetails == null ? IntPtr.Zero : matchDetails.PData, out score));
			GC.KeepAlive(this);
			// Update runs only after the native call has passed NResult.Check.
			if (matchDetails != null) matchDetails.Update();
			return score;
		}

		public int IdentifyNext(byte[] template)
		{
			return IdentifyNext(template, null);
		}

		public int IdentifyNext(byte[] template, NfsmMatchDetails matchDetails)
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
			NResult.Check(NfsmIdentifyEnd(Handle));
			GC.KeepAlive(this);
		}

		public object GetParameter(ushort partId, ushort parameterId)
		{
			// Same path as GetStaticParameter, but with this instance's Handle.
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
			get { return (int)GetParameter(PartNone, ParameterMatchingThreshold); }
			set { SetParameter(PartNone, ParameterMatchingThreshold, value); }
		}

		/// <summary>
		/// These two properties use PartNone here, while NMatcher reaches the same ids through
		/// PartFingers.
		/// </summary>
		public int MinMatchedFingerCount
		{
			get { return (int)GetParameter(PartNone, ParameterMinMatchedFingerCount); }
			set { SetParameter(PartNone, ParameterMinMatchedFingerCount, value); }
		}

		public int MinMatchedFingerCountThreshold
		{
			get { return (int)GetParameter(PartNone, ParameterMinMatchedFingerCountThreshold); }
			set { SetParameter(PartNone, ParameterMinMatchedFingerCountThreshold, value); }
		}

		/// <summary>
		/// The Nfm properties address PartNfm with ids from NFMatcher; each getter's cast unboxes,
		/// so the boxed value must be exactly a byte, an int or a uint respectively, or
		/// InvalidCastException is thrown.
		/// </summary>
		public byte NfmMaximalRotation
		{
			get { return (byte)GetParameter(PartNfm, NFMatcher.ParameterMaximalRotation); }
			set { SetParameter(PartNfm, NFMatcher.ParameterMaximalRotation, value); }
		}

		/// <summary>
		/// Stored as int; converting the enum to int before calling SetParameter keeps an
		/// enum-typed box away from NParameters.
		/// </summary>
		public NfmSpeed NfmMatchingSpeed
		{
			get { return (NfmSpeed)(int)GetParameter(PartNfm, NFMatcher.ParameterMatchingSpeed); }
			set { SetParameter(PartNfm, NFMatcher.ParameterMatchingSpeed, (int)value); }
		}

		public uint NfmMode
		{
			get { return (uint)GetParameter(PartNfm, NFMatcher.ParameterMode); }
			set { SetParameter(PartNfm, NFMatcher.ParameterMode, value); }
		}
		#endregion
	}
}
