/*
 * Wraps a native matcher handle and provides template verification, a three-step identification
 * sequence and parameter access on top of it. Each instance creates its native matcher while it is
 * being constructed and hands the handle to NObject, and FreeHandle later releases it through the
 * native free call. The byte-array overloads pin their arrays and forward to the pointer
 * overloads. The pointer overloads reject negative sizes, call the native function on Handle, pass
 * the result code to NResult.Check and then call GC.KeepAlive. Match details come back as wrappers
 * built by the virtual CreateMatchDetails, and parameters go through NParameters with two static
 * delegates bound to the native get and set functions.
 */
using System;
using System.Runtime.InteropServices;

namespace Neurotec.Biometrics
{
	/// <summary>
	/// MatchingSpeed sends these values to the native side as int, so the explicit numbers are what
	/// it receives; for example, High sends 256.
	/// </summary>
	[Serializable]
	public enum NfmSpeed
	{
		Low = 0,
		Medium = 128,
		High = 256
	}

	public class NFMatcher : NObject
	{
		#region Parameters
		/// <summary>
		/// These IDs go unchanged to NParameters together with this class's native get and set
		/// delegates. The typed properties further down cover exactly these four IDs.
		/// </summary>
		public const ushort ParameterMatchingThreshold = 200;
		public const ushort ParameterMaximalRotation = 201;
		public const ushort ParameterMatchingSpeed = 220;
		public const ushort ParameterMode = 1000;
		#endregion

		#region Mode
		/// <summary>
		/// These are candidate values for the Mode property. They are plain uint constants, so Mode
		/// accepts any uint and nothing here checks a value against this list.
		/// </summary>
		public const uint ModeGeneral = 0u;
		public const uint ModeDigitalPersonaUareU = 100u;
		public const uint ModeBiometrikaFX2000 = 200u;
		public const uint ModeBiometrikaFX3000 = 201u;
		public const uint ModeKeytronicSecureDesktop = 300u;
		public const uint ModeIdentixTouchView = 400u;
		public const uint ModeIdentixDfr2090 = 401u;
		public const uint ModePreciseBiometrics100CS = 500u;
		public const uint ModeUpekTouchChip = 600u;
		public const uint ModeIdenticatorTechnologyDF90 = 700u;
		public const uint ModeAuthentecAFS2 = 800u;
		public const uint ModeAuthentecAes4000 = 810u;
		public const uint ModeAuthentecAes2501B = 811u;
		public const uint ModeAtmelFingerChip = 900u;
		public const uint ModeBmfBlp100 = 1000u;
		public const uint ModeSecugenHamster = 1100u;
		public const uint ModeEthentica = 1200u;
		public const uint ModeCrossMatchVerifier300 = 1300u;
		public const uint ModeNitgenFingkeyHamster = 1400u;
		public const uint ModeTestechBioI = 1500u;
		public const uint ModeDigentIzzix = 1600u;
		public const uint ModeStartekFM200 = 1700u;
		public const uint ModeFujitsuMbf200 = 1800u;
		public const uint ModeFutronicFS80 = 1900u;
		public const uint ModeLighTuningLttC500 = 2000u;
		public const uint ModeTacomaCmos = 2100u;
		#endregion

		#region P/Invoke
		[DllImport("NMatcher.dll")]
		private static extern int NfmCopyParameters(IntPtr hDstMatcher, IntPtr hSrcMatcher);

		[DllImport("NMatcher.dll")]
		private static extern int NfmCreate(out IntPtr hMatcher);

		[DllImport("NMatcher.dll")]
		private static extern void NfmFree(IntPtr hMatcher);

		[DllImport("NMatcher.dll")]
		private static extern int NfmReset(IntPtr hMatcher);

		/// <summary>
		/// There are two declarations of the same entry point. This one lets callers pass
		/// IntPtr.Zero when they want no details, and the next one receives the details pointer
		/// through out.
		/// </summary>
		[DllImport("NMatcher.dll")]
		private static extern int NfmVerify(IntPtr hMatcher, IntPtr template1, UIntPtr template1Size, IntPtr template2, UIntPtr template2Size, IntPtr ppMatchDetails, out int score);

		[DllImport("NMatcher.dll")]
		private static extern int NfmVerify(IntPtr hMatcher, IntPtr template1, UIntPtr template1Size, IntPtr template2, UIntPtr template2Size, out IntPtr pMatchDetails, out int score);

		[DllImport("NMatcher.dll")]
		private static extern int NfmIdentifyStart(IntPtr hMatcher, IntPtr templ, UIntPtr templSize, IntPtr ppMatchDetails);

		[DllImport("NMatcher.dll")]
		private static extern int NfmIdentifyStart(IntPtr hMatcher, IntPtr templ, UIntPtr templSize, out IntPtr pMatchDetails);

		[DllImport("NMatcher.dll")]
		private static extern int NfmIdentifyNext(IntPtr hMatcher, IntPtr templ, UIntPtr templSize, IntPtr pMatchDetails, out int score);

		[DllImport("NMatcher.dll")]
		private static extern int NfmIdentifyEnd(IntPtr hMatcher);

		[DllImport("NMatcher.dll", CharSet = CharSet.Unicode)]
		private static extern int NfmGetParameter(IntPtr hMatcher, uint parameterId, IntPtr pValue);

		[DllImport("NMatcher.dll", CharSet = CharSet.Unicode)]
		private static extern int NfmSetParameter(IntPtr hMatcher, uint parameterId, IntPtr pValue);
		#endregion

		/// <summary>
		/// This method is static because it must run before the NObject base constructor, which
		/// receives the new handle as its argument.
		/// </summary>
		private static IntPtr Create()
		{
			IntPtr handle;
			NResult.Check(NfmCreate(out handle));
			return handle;
		}

		/// <summary>
		/// The true flag goes to NObject together with the handle, and FreeHandle below releases
		/// that handle through the native free call.
		/// </summary>
		public NFMatcher() : base(Create(), true) { }
		
		protected override void FreeHandle(IntPtr handle)
		{
			NfmFree(handle);
		}

		/// <summary>
		/// This is virtual so that a subclass can return its own details type. All Verify and
		/// IdentifyStart overloads that report details build them here.
		/// </summary>
		protected virtual NfmMatchDetails CreateMatchDetails(IntPtr pData, bool ownsData)
		{
			return new NfmMatchDetails(pData, ownsData);
		}

		public void Reset()
		{
			NResult.Check(NfmReset(Handle));
			// Keeps this object reachable until the native call on Handle has returned.
			GC.KeepAlive(this);
		}

		public int Verify(IntPtr template1, int template1Size, IntPtr template2, int template2Size)
		{
			// This check is needed because the cast to uint below would wrap a negative size
			// instead of failing; for example, -1 would become 4294967295.
			if (template1Size < 0) throw new ArgumentOutOfRangeException("template1Size", "template1Size is less than zero");
			if (template2Size < 0) throw new ArgumentOutOfRangeException("template2Size", "template2Size is less than zero");
			int score;
			// IntPtr.Zero selects the overload without a details out-parameter, so no details
			// pointer is requested.
			NResult.Check(NfmVerify(Handle, template1, new UIntPtr((uint)template1Size), template2, new UIntPtr((uint)template2Size), IntPtr.Zero, out score));
			GC.KeepAlive(this);
			return score;
		}

		public int Verify(IntPtr template1, int template1Size, IntPtr template2, int template2Size, out NfmMatchDetails matchDetails)
		{
			if (template1Size < 0) throw new ArgumentOutOfRangeException("template1Size", "template1Size is less than zero");
			if (template2Size < 0) throw new ArgumentOutOfRangeException("template2Size", "template2Size is less than zero");
			IntPtr pMatchDetails;
			int score;
			NResult.Check(NfmVerify(Handle, template1, new UIntPtr((uint)template1Size), template2, new UIntPtr((uint)template2Size), out pMatchDetails, out score));
			GC.KeepAlive(this);
			// The wrapper is given ownsData true, which puts the native details pointer in its
			// care.
			matchDetails = CreateMatchDetails(pMatchDetails, true);
			return score;
		}

		public int Verify(byte[] template1, byte[] template2)
		{
			if (template1 == null) throw new ArgumentNullException("template1");
			if (template2 == null) throw new ArgumentNullException("template2");
			// Pinning stops the GC from moving the arrays while native code reads them through the
			// raw addresses. Both handles are freed in finally, even when the call throws.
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

		public int Verify(byte[] template1, byte[] template2, out NfmMatchDetails matchDetails)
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

		/// <summary>
		/// The managed class stores no identification state. Start, Next and End each forward to a
		/// native call on the same Handle, so any session state lives behind that handle.
		/// </summary>
		public void IdentifyStart(IntPtr template, int templateSize)
		{
			if (templateSize < 0) throw new ArgumentOutOfRangeException("templateSize", "templateSize is less than zero");
			NResult.Check(NfmIdentifyStart(Handle, template, new UIntPtr((uint)templateSize), IntPtr.Zero));
			GC.KeepAlive(this);
		}

		public void IdentifyStart(IntPtr template, int templateSize, out NfmMatchDetails matchDetails)
		{
			if (templateSize < 0) throw new ArgumentOutOfRangeException("templateSize", "templateSize is less than zero");
			IntPtr pMatchDetails;
			NResult.Check(NfmIdentifyStart(Handle, template, new UIntPtr((uint)templateSize), out pMatchDetails));
			GC.KeepAlive(this);
			matchDetails = CreateMatchDetails(pMatchDetails, true);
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

		public void IdentifyStart(byte[] template, out NfmMatchDetails matchDetails)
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
		/// Passing null means IdentifyNext sends IntPtr.Zero and skips Update.
		/// </summary>
		public int IdentifyNext(IntPtr template, int templateSize)
		{
			return IdentifyNext(template, templateSize, null);
		}

		public int IdentifyNext(IntPtr template, int templateSize, NfmMatchDetails matchDetails)
		{
			if (templateSize < 0) throw new ArgumentOutOfRangeException("templateSize", "templateSize is less than zero");
			int score;
			// Instead of requesting a new pointer, this passes the existing details object's PData
			// so the native call writes into that buffer.
			NResult.Check(NfmIdentifyNext(Handle, template, new UIntPtr((uint)templateSize), matchDetails == null ? IntPtr.Zero : matchDetails.PData, out score));
			GC.KeepAlive(this);
			if (matchDetails != null)
			{
				// Update runs only after the native result has passed NResult.Check.
				matchDetails.Update();
			}
			return score;
		}

		public int IdentifyNext(byte[] template)
		{
			return IdentifyNext(template, null);
		}

		public int IdentifyNext(byte[] template, NfmMatchDetails matchDetails)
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
			NResult.Check(NfmIdentifyEnd(Handle));
			GC.KeepAlive(this);
		}

		/// <summary>
		/// These delegates are created once per class and reused for every instance and static
		/// parameter call.
		/// </summary>
		protected static readonly NGetParameter getParameter = NfmGetParameter;
		protected static readonly NSetParameter setParameter = NfmSetParameter;

		#region Parameters
		public object GetParameter(ushort parameterId)
		{
			object ret = NParameters.GetValue(Handle, parameterId, getParameter);
			GC.KeepAlive(this);
			return ret;
		}

		public void SetParameter(ushort parameterId, object value)
		{
			// Setting a value also receives the getter delegate.
			NParameters.SetValue(Handle, parameterId, value, getParameter, setParameter);
			GC.KeepAlive(this);
		}

		public int MatchingThreshold
		{
			// Unboxing needs the exact type, so this cast throws InvalidCastException unless
			// NParameters returns a boxed int. Likewise, MaximalRotation needs a boxed byte and
			// Mode needs a boxed uint.
			get { return (int)GetParameter(ParameterMatchingThreshold); }
			set { SetParameter(ParameterMatchingThreshold, value); }
		}

		public byte MaximalRotation
		{
			get { return (byte)GetParameter(ParameterMaximalRotation); }
			set { SetParameter(ParameterMaximalRotation, value); }
		}

		public NfmSpeed MatchingSpeed
		{
			get { return (NfmSpeed)(int)GetParameter(ParameterMatchingSpeed); }
			// The enum is converted to int before boxing, so NParameters is handed an int rather
			// than an NfmSpeed.
			set { SetParameter(ParameterMatchingSpeed, (int)value); }
		}

		public uint Mode
		{
			get { return (uint)GetParameter(ParameterMode); }
			set { SetParameter(ParameterMode, value); }
		}

		public static void CopyParameters(NFMatcher sourceMatcher, NFMatcher destinationMatcher)
		{
			if (sourceMatcher == null) throw new ArgumentNullException("sourceMatcher");
			if (destinationMatcher == null) throw new ArgumentNullException("destinationMatcher");
			// The native call takes the destination first and the source second, which is the
			// reverse of this method's parameter order.
			NResult.Check(NfmCopyParameters(destinationMatcher.Handle, sourceMatcher.Handle));
			GC.KeepAlive(sourceMatcher);
			GC.KeepAlive(destinationMatcher);
		}

		public static object GetStaticParameter(ushort parameterId)
		{
			// IntPtr.Zero as the handle ties the value to no instance, so there is no object to
			// keep alive.
			return NParameters.GetValue(IntPtr.Zero, parameterId, getParameter);
		}

		public static void SetStaticParameter(ushort parameterId, object value)
		{
			NParameters.SetValue(IntPtr.Zero, parameterId, value, getParameter, setParameter);
		}
		#endregion
	}
}
