/*
 * Wraps a second kind of native matcher in the same way as NFMatcher, but its scores are doubles
 * and it returns no match details. The constructor gets the handle from the native create call
 * before the NObject base runs, and FreeHandle releases it. Native calls made directly on Handle
 * are checked with NResult.Check and followed by GC.KeepAlive. Byte-array overloads pin their
 * arrays and delegate to the pointer overloads, which reject negative sizes. Parameter access goes
 * through NParameters with static delegates bound to the native get and set functions, using a
 * null handle for the static variants.
 */
using System;
using System.Runtime.InteropServices;

namespace Neurotec.Biometrics
{
	public class NLMatcher : NObject
	{
		#region Parameters
		/// <summary>
		/// These IDs go unchanged to NParameters together with this class's native delegates. Only
		/// the threshold and speed IDs have typed properties.
		/// </summary>
		public const ushort ParameterName = 10;
		public const ushort ParameterVersionHigh = 11;
		public const ushort ParameterVersionLow = 12;
		public const ushort ParameterCopyright = 13;
		public const ushort ParameterMatchingThreshold = 10000;
		public const ushort ParameterMatchingSpeed = 10001;
		#endregion

		#region P/Invoke
		[DllImport("NMatcher.dll")]
		private static extern int NlmCreate(out IntPtr hMatcher);

		[DllImport("NMatcher.dll")]
		private static extern int NlmReset(IntPtr hMatcher);

		[DllImport("NMatcher.dll")]
		private static extern void NlmFree(IntPtr hMatcher);

		[DllImport("NMatcher.dll")]
		private static extern int NlmCopyParameters(IntPtr hDstMatcher, IntPtr hSrcMatcher);

		[DllImport("NMatcher.dll", CharSet = CharSet.Unicode)]
		private static extern int NlmGetParameter(IntPtr hMatcher, uint parameterId, IntPtr pValue);

		[DllImport("NMatcher.dll", CharSet = CharSet.Unicode)]
		private static extern int NlmSetParameter(IntPtr hMatcher, uint parameterId, IntPtr pValue);

		/// <summary>
		/// The score comes back as a double, which is why every Verify and IdentifyNext in this
		/// class returns double.
		/// </summary>
		[DllImport("NMatcher.dll")]
		private static extern int NlmVerify(IntPtr hMatcher, IntPtr template1, UIntPtr template1Size, IntPtr template2, UIntPtr template2Size, out double score);

		[DllImport("NMatcher.dll")]
		private static extern int NlmIdentifyStart(IntPtr hMatcher, IntPtr templ, UIntPtr templSize);

		[DllImport("NMatcher.dll")]
		private static extern int NlmIdentifyNext(IntPtr hMatcher, IntPtr templ, UIntPtr templSize, out double score);

		[DllImport("NMatcher.dll")]
		private static extern int NlmIdentifyEnd(IntPtr hMatcher);
		#endregion

		/// <summary>
		/// This method is static because it runs before the NObject base constructor receives the
		/// handle.
		/// </summary>
		private static IntPtr Create()
		{
			IntPtr handle;
			NResult.Check(NlmCreate(out handle));
			return handle;
		}

		public NLMatcher() : base(Create(), true) { }

		/// <summary>
		/// Releases the handle that NObject was given with ownership true.
		/// </summary>
		protected override void FreeHandle(IntPtr handle)
		{
			NlmFree(handle);
		}

		public void Reset()
		{
			NResult.Check(NlmReset(Handle));
			// Keeps this object reachable until the native call using Handle has returned.
			GC.KeepAlive(this);
		}

		public double Verify(IntPtr template1, int template1Size, IntPtr template2, int template2Size)
		{
			// Without this check, the uint cast would wrap a negative size; for example, -5 would
			// become 4294967291.
			if (template1Size < 0) throw new ArgumentOutOfRangeException("template1Size", "template1Size is less than zero");
			if (template2Size < 0) throw new ArgumentOutOfRangeException("template2Size", "template2Size is less than zero");
			double score;
			NResult.Check(NlmVerify(Handle, template1, new UIntPtr((uint)template1Size), template2, new UIntPtr((uint)template2Size), out score));
			GC.KeepAlive(this);
			return score;
		}

		public double Verify(byte[] template1, byte[] template2)
		{
			if (template1 == null) throw new ArgumentNullException("template1");
			if (template2 == null) throw new ArgumentNullException("template2");
			// Pinning keeps both arrays at fixed addresses during the native call. The finally
			// block unpins them even if Verify throws.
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

		/// <summary>
		/// No session state is kept in managed code. Start, Next and End each make one checked
		/// native call on Handle.
		/// </summary>
		public void IdentifyStart(IntPtr template, int templateSize)
		{
			if (templateSize < 0) throw new ArgumentOutOfRangeException("templateSize", "templateSize is less than zero");
			NResult.Check(NlmIdentifyStart(Handle, template, new UIntPtr((uint)templateSize)));
			GC.KeepAlive(this);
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

		public double IdentifyNext(IntPtr template, int templateSize)
		{
			if (templateSize < 0) throw new ArgumentOutOfRangeException("templateSize", "templateSize is less than zero");
			double vlScore;
			// Each call returns a fresh score for the template passed here.
			NResult.Check(NlmIdentifyNext(Handle, template, new UIntPtr((uint)templateSize), out vlScore));
			GC.KeepAlive(this);
			return vlScore;
		}

		public double IdentifyNext(byte[] template)
		{
			if (template == null) throw new ArgumentNullException("template");
			GCHandle templateHandle = GCHandle.Alloc(template, GCHandleType.Pinned);
			try
			{
				return IdentifyNext(templateHandle.AddrOfPinnedObject(), template.Length);
			}
			finally
			{
				templateHandle.Free();
			}
		}

		public void IdentifyEnd()
		{
			NResult.Check(NlmIdentifyEnd(Handle));
			GC.KeepAlive(this);
		}

		/// <summary>
		/// These delegates are created once for the class and shared by the instance and static
		/// parameter methods.
		/// </summary>
		protected static readonly NGetParameter getParameter = NlmGetParameter;
		protected static readonly NSetParameter setParameter = NlmSetParameter;

		#region Parameters
		public object GetParameter(ushort parameterId)
		{
			object ret = NParameters.GetValue(Handle, parameterId, getParameter);
			GC.KeepAlive(this);
			return ret;
		}

		public void SetParameter(ushort parameterId, object value)
		{
			NParameters.SetValue(Handle, parameterId, value, getParameter, setParameter);
			GC.KeepAlive(this);
		}

		public double MatchingThreshold
		{
			// The unbox succeeds only if NParameters returns a boxed double; any other boxed type
			// throws InvalidCastException.
			get { return (double)GetParameter(ParameterMatchingThreshold); }
			set { SetParameter(ParameterMatchingThreshold, value); }
		}

		public NlmSpeed MatchingSpeed
		{
			get { return (NlmSpeed)(int)GetParameter(ParameterMatchingSpeed); }
			// The value is converted through int in both directions, so NParameters only ever
			// handles an int for the speed.
			set { SetParameter(ParameterMatchingSpeed, (int)value); }
		}

		public static void CopyParameters(NLMatcher sourceMatcher, NLMatcher destinationMatcher)
		{
			if (sourceMatcher == null) throw new ArgumentNullException("sourceMatcher");
			if (destinationMatcher == null) throw new ArgumentNullException("destinationMatcher");
			// The native function takes the destination before the source.
			NResult.Check(NlmCopyParameters(destinationMatcher.Handle, sourceMatcher.Handle));
			GC.KeepAlive(sourceMatcher);
			GC.KeepAlive(destinationMatcher);
		}

		public static object GetStaticParameter(ushort parameterId)
		{
			// IntPtr.Zero makes this a class-wide value that no instance handle is involved in.
			return NParameters.GetValue(IntPtr.Zero, parameterId, getParameter);
		}

		public static void SetStaticParameter(ushort parameterId, object value)
		{
			NParameters.SetValue(IntPtr.Zero, parameterId, value, getParameter, setParameter);
		}
		#endregion
	}
}
