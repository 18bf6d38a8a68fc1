/*
 * Wraps the native matcher library NMatcher.dll in a managed NEMatcher and turns the match details
 * it returns into managed objects. NEMatcher holds a native handle, compares two templates through
 * Verify, and runs an identification sequence of IdentifyStart, repeated IdentifyNext calls and
 * IdentifyEnd, whose progress is kept only behind the native handle. Each byte-array overload pins
 * its arrays and forwards to the pointer overload, which rejects negative sizes before converting
 * them to UIntPtr. NemMatchDetails and NesmMatchDetails keep managed copies of native structs,
 * which Update refreshes after native code writes to them. NesmMatchDetails also walks a native
 * array of per-iris records into a read-only collection.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace Neurotec.Biometrics
{
	#region Instantiable Matcher Module

	/// <summary>
	/// Owns one native matcher handle. Every instance method passes Handle to an NMatcher.dll
	/// export and then calls GC.KeepAlive(this), so the garbage collector cannot treat the instance
	/// as dead while native code is still using its handle.
	/// </summary>
	public class NEMatcher : NObject
	{
		#region Public constants

		/// <summary>
		/// Parameter ids used by GetParameter and SetParameter. The MatchingThreshold and
		/// MatchingSpeed properties below read and write these ids.
		/// </summary>
		public const ushort ParameterMatchingThreshold = 10000;
		public const ushort ParameterMatchingSpeed = 10001;
		#endregion

		#region Private fields

		/// <summary>
		/// Delegates over the native get and set exports, shared by the static and the per-instance
		/// parameter methods. Holding them in static readonly fields keeps each delegate reachable
		/// for as long as the type is loaded.
		/// </summary>
		static protected readonly NGetParameter getParameter = new NGetParameter(NemGetParameter);
		static protected readonly NSetParameter setParameter = new NSetParameter(NemSetParameter);
		#endregion

		#region Constructors

		/// <summary>
		/// Create runs before the base constructor, so NemCreate's status has already gone through
		/// NResult.Check before the handle reaches NObject.
		/// </summary>
		public NEMatcher()
			: base(Create(), true)
		{
		}

		#endregion

		#region Private methods

		private static IntPtr Create()
		{
			IntPtr handle;
			NResult.Check(NemCreate(out handle));
			return handle;
		}

		#endregion

		#region Public static methods

		/// <summary>
		/// The native export takes the destination first and the source second, which is the
		/// reverse of this method's parameter order. Both instances are kept alive until the call
		/// returns.
		/// </summary>
		public static void CopyParameters(NEMatcher sourceMatcher, NEMatcher destinationMatcher)
		{
			if (sourceMatcher == null) throw new ArgumentNullException("sourceMatcher");
			if (destinationMatcher == null) throw new ArgumentNullException("destinationMatcher");

			NResult.Check(NemCopyParameters(destinationMatcher.Handle, sourceMatcher.Handle));
			GC.KeepAlive(sourceMatcher);
			GC.KeepAlive(destinationMatcher);
		}

		/// <summary>
		/// Reads a parameter with IntPtr.Zero in place of a matcher handle, so no NEMatcher
		/// instance is needed.
		/// </summary>
		public static object GetStaticParameter(ushort parameterId)
		{
			return NParameters.GetValue(IntPtr.Zero, parameterId, getParameter);
		}

		/// <summary>
		/// Writes a parameter with IntPtr.Zero in place of a matcher handle. SetValue receives the
		/// get delegate as well as the set delegate.
		/// </summary>
		public static void SetStaticParameter(ushort parameterId, object value)
		{
			NParameters.SetValue(IntPtr.Zero, parameterId, value, getParameter, setParameter);
		}
		#endregion

		#region Overridden protected methods

		/// <summary>
		/// Releases the handle that Create obtained from NemCreate. The native free call returns no
		/// status, so nothing is checked here.
		/// </summary>
		protected override void FreeHandle(IntPtr handle)
		{
			NemFree(handle);
		}

		/// <summary>
		/// Wraps a details pointer returned by Verify or IdentifyStart, which always pass ownsData
		/// as true. Because the method is virtual, a derived matcher can return a subclass of
		/// NemMatchDetails instead.
		/// </summary>
		protected virtual NemMatchDetails CreateMatchDetails(IntPtr pData, bool ownsData)
		{
			return new NemMatchDetails(pData, ownsData);
		}

		#endregion

		#region Public methods

		public void Reset()
		{
			NResult.Check(NemReset(Handle));
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Pointer overload for templates already in unmanaged or pinned memory. The sizes are
		/// checked because a negative int cast to uint wraps around, so -1 would reach native code
		/// as 4294967295. A null pointer goes where the details overload passes its out-parameter,
		/// and only the score comes back.
		/// </summary>
		public int Verify(IntPtr template1, int template1Size, IntPtr template2, int template2Size)
		{
			if (template1Size < 0) throw new ArgumentOutOfRangeException("template1Size", "template1Size is less than zero");
			if (template2Size < 0) throw new ArgumentOutOfRangeException("template2Size", "template2Size is less than zero");

			int score;
			NResult.Check(NemVerify(Handle, template1, new UIntPtr((uint)template1Size), template2, new UIntPtr((uint)template2Size), IntPtr.Zero, out score));
			GC.KeepAlive(this);
			return score;
		}

		/// <summary>
		/// Same comparison, but NemVerify writes out a details pointer. The instance is kept alive
		/// first, and the pointer is then wrapped through CreateMatchDetails with ownsData set to
		/// true.
		/// </summary>
		public int Verify(IntPtr template1, int template1Size, IntPtr template2, int template2Size, out NemMatchDetails matchDetails)
		{
			if (template1Size < 0) throw new ArgumentOutOfRangeException("template1Size", "template1Size is less than zero");
			if (template2Size < 0) throw new ArgumentOutOfRangeException("template2Size", "template2Size is less than zero");

			IntPtr pMatchDetails;
			int score;
			NResult.Check(NemVerify(Handle, template1, new UIntPtr((uint)template1Size), template2, new UIntPtr((uint)template2Size), out pMatchDetails, out score));
			GC.KeepAlive(this);
			matchDetails = CreateMatchDetails(pMatchDetails, true);
			return score;
		}

		/// <summary>
		/// Pins both arrays so the collector cannot move them while native code reads through their
		/// addresses, and passes each array's full length. The pins are released in finally even
		/// when the pointer overload throws. Null arrays are rejected before any pin is taken, so
		/// that path has nothing to free.
		/// </summary>
		public int Verify(byte[] template1, byte[] template2)
		{
			if (template1 == null) throw new ArgumentNullException("template1");
			if (template2 == null) throw new ArgumentNullException("template2");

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
		/// Same pinning as the overload above; the details come back through the pointer overload's
		/// out-parameter.
		/// </summary>
		public int Verify(byte[] template1, byte[] template2, out NemMatchDetails matchDetails)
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
		/// Begins an identification sequence with this template and requests no details. A null
		/// pointer stands where the details overload passes its out-parameter.
		/// </summary>
		public void IdentifyStart(IntPtr template, int templateSize)
		{
			if (templateSize < 0) throw new ArgumentOutOfRangeException("templateSize", "templateSize is less than zero");

			NResult.Check(NemIdentifyStart(Handle, template, new UIntPtr((uint)templateSize), IntPtr.Zero));
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Begins the sequence and wraps the returned details pointer. That object can then be
		/// passed to each IdentifyNext call, which hands its native block to NemIdentifyNext and
		/// then refreshes its managed copy.
		/// </summary>
		public void IdentifyStart(IntPtr template, int templateSize, out NemMatchDetails matchDetails)
		{
			if (templateSize < 0) throw new ArgumentOutOfRangeException("templateSize", "templateSize is less than zero");

			IntPtr pMatchDetails;
			NResult.Check(NemIdentifyStart(Handle, template, new UIntPtr((uint)templateSize), out pMatchDetails));
			GC.KeepAlive(this);
			matchDetails = CreateMatchDetails(pMatchDetails, true);
		}

		/// <summary>
		/// The pin is held only until the pointer overload returns, and is released in finally
		/// whether or not that call threw.
		/// </summary>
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

		public void IdentifyStart(byte[] template, out NemMatchDetails matchDetails)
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
		/// Compares one more template in the current sequence without details, by delegating with a
		/// null details object.
		/// </summary>
		public int IdentifyNext(IntPtr template, int templateSize)
		{
			return IdentifyNext(template, templateSize, null);
		}

		/// <summary>
		/// With a details object, its native block is passed to NemIdentifyNext, and Update then
		/// copies the native fields into the managed copy, so Score reflects this comparison. With
		/// null, IntPtr.Zero is passed and nothing is refreshed.
		/// </summary>
		public int IdentifyNext(IntPtr template, int templateSize, NemMatchDetails matchDetails)
		{
			if (templateSize < 0) throw new ArgumentOutOfRangeException("templateSize", "templateSize is less than zero");

			int score;
			NResult.Check(NemIdentifyNext(Handle, template, new UIntPtr((uint)templateSize), matchDetails == null ? IntPtr.Zero : matchDetails.PData, out score));
			GC.KeepAlive(this);
			if (matchDetails != null)
			{
				matchDetails.Update();
			}
			return score;
		}

		public int IdentifyNext(byte[] template)
		{
			return IdentifyNext(template, null);
		}

		/// <summary>
		/// A null template is rejected, but a null details object is allowed and means no details.
		/// </summary>
		public int IdentifyNext(byte[] template, NemMatchDetails matchDetails)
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

		/// <summary>
		/// Ends the sequence through NemIdentifyEnd. No managed state tracks the sequence, so
		/// nothing here checks that IdentifyStart was called first.
		/// </summary>
		public void IdentifyEnd()
		{
			NResult.Check(NemIdentifyEnd(Handle));
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Same parameter path as GetStaticParameter, but against this matcher's handle.
		/// </summary>
		public object GetParameter(ushort parameterId)
		{
			object value = NParameters.GetValue(Handle, parameterId, getParameter);
			GC.KeepAlive(this);
			return value;
		}

		public void SetParameter(ushort parameterId, object value)
		{
			NParameters.SetValue(Handle, parameterId, value, getParameter, setParameter);
			GC.KeepAlive(this);
		}

		/// <summary>
		/// The stored value is unboxed directly as int, so the getter relies on NParameters
		/// returning a boxed int for this id.
		/// </summary>
		public int MatchingThreshold
		{
			get { return (int)GetParameter(ParameterMatchingThreshold); }
			set { SetParameter(ParameterMatchingThreshold, value); }
		}

		/// <summary>
		/// Stored as an int. The getter unboxes to int and then converts to NemSpeed, and the
		/// setter converts the enum back to int.
		/// </summary>
		public NemSpeed MatchingSpeed
		{
			get { return (NemSpeed)(int)GetParameter(ParameterMatchingSpeed); }
			set { SetParameter(ParameterMatchingSpeed, (int)value); }
		}
		#endregion

		#region Interop

		#region NEM create, reset and free

		[DllImport("NMatcher.dll")]
		private static extern int NemCreate(out IntPtr hMatcher);

		[DllImport("NMatcher.dll")]
		private static extern int NemReset(IntPtr hMatcher);

		[DllImport("NMatcher.dll")]
		private static extern void NemFree(IntPtr hMatcher);
		#endregion

		#region NEM parameters

		[DllImport("NMatcher.dll")]
		private static extern int NemCopyParameters(IntPtr hDstMatcher, IntPtr hSrcMatcher);

		[DllImport("NMatcher.dll", CharSet = CharSet.Unicode)]
		private static extern int NemGetParameter(IntPtr hMatcher, uint parameterId, IntPtr pValue);

		[DllImport("NMatcher.dll", CharSet = CharSet.Unicode)]
		private static extern int NemSetParameter(IntPtr hMatcher, uint parameterId, IntPtr pValue);
		#endregion

		#region NEM verify

		/// <summary>
		/// Two declarations of the same export. This one takes the details argument as a plain
		/// IntPtr so callers can pass IntPtr.Zero, while the next one receives a pointer through
		/// out.
		/// </summary>
		[DllImport("NMatcher.dll")]
		private static extern int NemVerify(IntPtr hMatcher, IntPtr template1, UIntPtr template1Size, IntPtr template2, UIntPtr template2Size, IntPtr ppMatchDetails, out int score);

		[DllImport("NMatcher.dll")]
		private static extern int NemVerify(IntPtr hMatcher, IntPtr template1, UIntPtr template1Size, IntPtr template2, UIntPtr template2Size, out IntPtr pMatchDetails, out int score);
		#endregion

		#region NEM identify

		/// <summary>
		/// Same pairing as NemVerify: a plain IntPtr so zero can be passed, and an out IntPtr to
		/// receive details.
		/// </summary>
		[DllImport("NMatcher.dll")]
		private static extern int NemIdentifyStart(IntPtr hMatcher, IntPtr templ, UIntPtr templSize, IntPtr ppMatchDetails);

		[DllImport("NMatcher.dll")]
		private static extern int NemIdentifyStart(IntPtr hMatcher, IntPtr templ, UIntPtr templSize, out IntPtr pMatchDetails);

		[DllImport("NMatcher.dll")]
		private static extern int NemIdentifyNext(IntPtr hMatcher, IntPtr templ, UIntPtr templSize, IntPtr pMatchDetails, out int score);

		[DllImport("NMatcher.dll")]
		private static extern int NemIdentifyEnd(IntPtr hMatcher);

		#endregion

		#endregion
	}

	#endregion

	/// <summary>
	/// Managed view of one record in the native iris array of an NesmMatchDetails.
	/// NesmIrisMatchDetailsCollection builds these one per record and refreshes them, and each
	/// property getter first runs the owner's check.
	/// </summary>
	public sealed class NesmIrisMatchDetails : MarshalByRefObject
	{
		#region Private fields

		private NesmMatchDetails owner;
		private IntPtr pData;
		/// <summary>
		/// Managed copy of the record at pData. Update overwrites its fields in place, and Dispose
		/// sets it to null.
		/// </summary>
		private IrisMatchDetailsData data = new IrisMatchDetailsData();

		private IrisNemMatchDetails nemMatchDetails;
		#endregion

		#region Private types

		/// <summary>
		/// Field order and types must match the native record, because Marshal.SizeOf of this class
		/// is also the stride used to step from one record to the next.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		private sealed class IrisMatchDetailsData
		{
			#region Public fields

			internal int Score;
			internal int MatchedIndex;
			internal IntPtr NemMatchDetails = IntPtr.Zero;
			#endregion
		}

		/// <summary>
		/// Nested details wrapper created with ownsData false. IsOwned reports true while owner is
		/// set, and false once Dispose has cleared it.
		/// </summary>
		private sealed class IrisNemMatchDetails : NemMatchDetails
		{
			#region Public fields

			internal NesmMatchDetails owner = null;		
			#endregion

			public IrisNemMatchDetails(IntPtr pData, NesmMatchDetails owner)
				: base(pData, false)
			{ 
				this.owner = owner;
			}

			#region Internal methods

			/// <summary>
			/// Gives the enclosing class access to the protected Update.
			/// </summary>
			internal void UpdateInternal()
			{
				Update();
			}

			#endregion

			#region Overridden protected properties

			protected override bool IsOwned
			{
				get { return owner != null; }
			}
			#endregion
		}
		#endregion

		#region Private methods

		/// <summary>
		/// Saves the start address, reads the record there, then advances the caller's pointer by
		/// one record so the next construction reads the following element. With two ints and a
		/// pointer laid out in sequence, the step is 4 + 4 + 8 = 16 bytes in a 64-bit process and
		/// 12 bytes in a 32-bit one. The nested wrapper is created only when the record's pointer
		/// is non-zero.
		/// </summary>
		internal NesmIrisMatchDetails(ref IntPtr pData, NesmMatchDetails owner)
		{
			this.owner = owner;
			this.pData = pData;

			Update();
			pData = (IntPtr)(pData.ToInt64() + Marshal.SizeOf(typeof(IrisMatchDetailsData)));
			this.nemMatchDetails = data.NemMatchDetails == IntPtr.Zero ? null : new IrisNemMatchDetails(data.NemMatchDetails, owner);		
		}

		/// <summary>
		/// Clears the nested wrapper's owner before disposing it, so its IsOwned is false during
		/// that call. Data is then set to null, so Update must not run after this.
		/// </summary>
		internal void Dispose()
		{
			if (nemMatchDetails != null)
			{
				nemMatchDetails.owner = null;
				nemMatchDetails.Dispose();
				nemMatchDetails = null;
			}

			data = null;
		}

		/// <summary>
		/// Re-reads the record from the saved address into the existing data object, then refreshes
		/// the nested details. Whether a nested wrapper exists is decided once in the constructor
		/// and is not re-evaluated here.
		/// </summary>
		internal void Update()
		{
			Marshal.PtrToStructure(pData, data);

			if (nemMatchDetails != null)
			{
				nemMatchDetails.UpdateInternal();
			}
		}
		#endregion

		#region Public properties

		/// <summary>
		/// Each getter runs the owner's check before returning the values read by the last Update.
		/// </summary>
		public int Score
		{
			get
			{
				owner.CheckInternal();
				return data.Score;
			}
		}

		public int MatchedIndex
		{
			get
			{
				owner.CheckInternal();
				return data.MatchedIndex;
			}
		}

		public NemMatchDetails NemMatchDetails
		{
			get
			{
				owner.CheckInternal();
				return nemMatchDetails;
			}
		}
		#endregion
	}

    #region Match Details

    /// <summary>
    /// Managed wrapper over a native match-details block that carries a Score. Update copies the
    /// native struct into data, so Score reflects the block only as of the last Update.
    /// </summary>
    public class NemMatchDetails : NInfoObject
    {
        #region Protected fields

        private MatchDetailsData data = new MatchDetailsData();
        #endregion

        #region Protected types

        /// <summary>
        /// Sequential layout that mirrors the native block, so UpdateData can marshal it.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        protected sealed class MatchDetailsData
        {
            #region Public fields

            internal int Score;
            #endregion
        }
        #endregion

        #region Constructors

        /// <summary>
        /// Copies the native fields right away so Score is valid as soon as construction finishes.
        /// ownsData is forwarded to the base unchanged.
        /// </summary>
        protected internal NemMatchDetails(IntPtr pData, bool ownsData)
            : base(pData, ownsData)
        {
            Update();
        }
        #endregion

        #region Internal Properties

        /// <summary>
        /// Exposes the base pointer internally so NEMatcher.IdentifyNext can pass this block to
        /// native code.
        /// </summary>
        internal IntPtr PData
        {
            get { return base.PData; }
        }
        #endregion

        #region Overridden protected methods

        protected override void FreeData(IntPtr pData)
        {
            NemMatchDetailsFree(pData);
        }

        protected override void ResetData()
        {
            data = null;
        }
        #endregion

        #region NemMatchDetails

        [DllImport("NMatcher.dll")]
        private static extern int NemMatchDetailsDeserialize(IntPtr buffer, UIntPtr bufferLength, out IntPtr pMatchDetails);

        /// <summary>
        /// Rejects negative lengths, which would wrap around when cast to uint. The returned
        /// wrapper is created with ownsData true.
        /// </summary>
        public static NemMatchDetails Deserialize(IntPtr buffer, int bufferLength)
        {
            if (bufferLength < 0) throw new ArgumentOutOfRangeException("bufferLength", "bufferLength is less than zero");

            IntPtr pMatchDetails;
            NResult.Check(NemMatchDetailsDeserialize(buffer, new UIntPtr((uint)bufferLength), out pMatchDetails));
            return new NemMatchDetails(pMatchDetails, true);
        }

        /// <summary>
        /// Pins the buffer only while the pointer overload runs, and unpins it in finally.
        /// </summary>
        public static NemMatchDetails Deserialize(byte[] buffer)
        {
            if (buffer == null) throw new ArgumentNullException("buffer");

            GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
            try
            {
                return Deserialize(bufferHandle.AddrOfPinnedObject(), buffer.Length);
            }
            finally
            {
                bufferHandle.Free();
            }
        }

        [DllImport("NMatcher.dll")]
        private static extern int NemMatchDetailsDeserializeFromStream(IntPtr hStream, out IntPtr pMatchDetails);

        [DllImport("NMatcher.dll")]
        private static extern void NemMatchDetailsFree(IntPtr pMatchDetails);

        [DllImport("NMatcher.dll")]
        private static extern int NemMatchDetailsSerialize(IntPtr pMatchDetails, out IntPtr buffer, out UIntPtr bufferLength);

        [DllImport("NMatcher.dll")]
        private static extern int NemMatchDetailsSerializeToStream(IntPtr pMatchDetails, IntPtr hStream);

        /// <summary>
        /// Wraps the managed stream in an NStream for the native call, passing false to FromStream,
        /// and disposes that wrapper when the using block ends.
        /// </summary>
        public static NemMatchDetails Deserialize(System.IO.Stream stream)
        {
            using (NStream nStream = NStream.FromStream(stream, false))
            {
                IntPtr pMatchDetails;
                NResult.Check(NemMatchDetailsDeserializeFromStream(nStream.Handle, out pMatchDetails));
                return new NemMatchDetails(pMatchDetails, true);
            }
        }
        #endregion

        #region Public methods

        /// <summary>
        /// Copies the native block into data through the base UpdateData. NEMatcher.IdentifyNext
        /// calls this after passing the block to native code.
        /// </summary>
        protected internal void Update()
        {
            UpdateData(data);
        }
        #endregion

        #region Public properties

        public int Score
        {
            get { return Data.Score; }
        }

        /// <summary>
        /// Runs Check before handing out the copy, so every public read of Score goes through that
        /// check.
        /// </summary>
        protected MatchDetailsData Data
        {
            get { Check(); return data; }
        }
        #endregion

        /// <summary>
        /// Has native code serialize the block into a new buffer, then wraps the buffer and its
        /// length in an NBuffer.
        /// </summary>
        public NBuffer Serialize()
        {
            IntPtr buffer;
            UIntPtr bufferLength;
            NResult.Check(NemMatchDetailsSerialize(PData, out buffer, out bufferLength));
            GC.KeepAlive(this);
            return NBuffer.Wrap(buffer, bufferLength);
        }

        public void Serialize(System.IO.Stream stream)
        {
            using (NStream nStream = NStream.FromStream(stream, false))
            {
                NResult.Check(NemMatchDetailsSerializeToStream(PData, nStream.Handle));
                GC.KeepAlive(this);
            }
        }
    }

    /// <summary>
    /// Details block holding a score plus a native array of IrisCount per-iris records starting at
    /// Irises. The constructor reads this header and then builds the iris collection from it.
    /// </summary>
    public class NesmMatchDetails : NInfoObject
    {
        #region Protected fields

        private MatchDetailsData data = new MatchDetailsData();
        #endregion

        #region Private fields

        private NesmIrisMatchDetailsCollection irises;
        #endregion

        #region Protected types

        [StructLayout(LayoutKind.Sequential)]
        protected sealed class MatchDetailsData
        {
            #region Public fields

            internal int Score;
            internal int IrisCount;
            internal IntPtr Irises = IntPtr.Zero;
            #endregion
        }
        #endregion

        #region Constructors

        /// <summary>
        /// Update runs while irises is still null, which is why Update checks for null. The
        /// collection is built afterwards from the IrisCount and Irises just read.
        /// </summary>
        protected internal NesmMatchDetails(IntPtr pData, bool ownsData)
            : base(pData, ownsData)
        {
            Update();
            irises = new NesmIrisMatchDetailsCollection(this);
        }
        #endregion

        #region Internal Methods
        /// <summary>
        /// Lets the per-iris objects run their owner's protected Check.
        /// </summary>
        internal void CheckInternal()
        {
            Check();
        }
        #endregion

        #region Internal Properties

        internal IntPtr PData
        {
            get { return base.PData; }
        }
        #endregion

        #region Overridden protected methods

        protected override void FreeData(IntPtr pData)
        {
            NesmMatchDetailsFree(pData);
        }

        protected override void ResetData()
        {
            data = null;
        }

        /// <summary>
        /// The iris items, and their nested wrappers, are disposed only on explicit disposal. On
        /// both paths irises is cleared before the base Dispose runs.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                irises.Dispose();
            }
            irises = null;

            base.Dispose(disposing);
        }

        #endregion

        #region NesmMatchDetails

        [DllImport("NMatcher.dll")]
        private static extern int NesmMatchDetailsDeserialize(IntPtr buffer, UIntPtr bufferLength, out IntPtr pMatchDetails);

        public static NesmMatchDetails Deserialize(IntPtr buffer, int bufferLength)
        {
            if (bufferLength < 0) throw new ArgumentOutOfRangeException("bufferLength", "bufferLength is less than zero");

            IntPtr pMatchDetails;
            NResult.Check(NesmMatchDetailsDeserialize(buffer, new UIntPtr((uint)bufferLength), out pMatchDetails));
            return new NesmMatchDetails(pMatchDetails, true);
        }

        public static NesmMatchDetails Deserialize(byte[] buffer)
        {
            if (buffer == null) throw new ArgumentNullException("buffer");

            GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
            try
            {
                return Deserialize(bufferHandle.AddrOfPinnedObject(), buffer.Length);
            }
            finally
            {
                bufferHandle.Free();
            }
        }

        [DllImport("NMatcher.dll")]
        private static extern int NesmMatchDetailsDeserializeFromStream(IntPtr hStream, out IntPtr pMatchDetails);

        [DllImport("NMatcher.dll")]
        private static extern void NesmMatchDetailsFree(IntPtr pMatchDetails);

        [DllImport("NMatcher.dll")]
        private static extern int NesmMatchDetailsSerialize(IntPtr pMatchDetails, out IntPtr buffer, out UIntPtr bufferLength);

        [DllImport("NMatcher.dll")]
        private static extern int NesmMatchDetailsSerializeToStream(IntPtr pMatchDetails, IntPtr hStream);

        public static NesmMatchDetails Deserialize(System.IO.Stream stream)
        {
            using (NStream nStream = NStream.FromStream(stream, false))
            {
                IntPtr pMatchDetails;
                NResult.Check(NesmMatchDetailsDeserializeFromStream(nStream.Handle, out pMatchDetails));
                return new NesmMatchDetails(pMatchDetails, true);
            }
        }
        #endregion

        #region Public methods

        /// <summary>
        /// Refreshes the header, then each iris record in place. The null check covers the call
        /// made from the constructor before the collection exists. A changed IrisCount or Irises
        /// read here does not rebuild the collection.
        /// </summary>
        protected internal void Update()
        {
            UpdateData(data);

            if (irises != null) irises.Update();
        }
        #endregion

        #region Public properties

        public int Score
        {
            get { return Data.Score; }
        }

        protected MatchDetailsData Data
        {
            get { Check(); return data; }
        }

        public NesmIrisMatchDetailsCollection Irises
        {
            get { Check(); return irises; }
        }
        #endregion

        public NBuffer Serialize()
        {
            IntPtr buffer;
            UIntPtr bufferLength;
            NResult.Check(NesmMatchDetailsSerialize(PData, out buffer, out bufferLength));
            GC.KeepAlive(this);
            return NBuffer.Wrap(buffer, bufferLength);
        }

        public void Serialize(System.IO.Stream stream)
        {
            using (NStream nStream = NStream.FromStream(stream, false))
            {
                NResult.Check(NesmMatchDetailsSerializeToStream(PData, nStream.Handle));
                GC.KeepAlive(this);
            }
        }

        /// <summary>
        /// Fixed-size, read-only list over the iris records read when the owner was constructed.
        /// Most members run the owner's Check themselves. IList.IndexOf and the IList indexer reach
        /// it through the typed IndexOf and the typed indexer.
        /// </summary>
        [Serializable]
        public sealed class NesmIrisMatchDetailsCollection : IList, ICollection, IEnumerable
        {
            #region Private fields

            private NesmMatchDetails owner;
            private NesmIrisMatchDetails[] items;
            #endregion

            #region Constructors

            /// <summary>
            /// Walks the native iris array from Irises; each NesmIrisMatchDetails constructor reads
            /// one record and advances pData by its size. With IrisCount 3 at address A in a 64-bit
            /// process, records are read at A, A + 16 and A + 32. With IrisCount 0 the array is
            /// empty and Irises is never read.
            /// </summary>
            internal NesmIrisMatchDetailsCollection(NesmMatchDetails owner)
            {
                this.owner = owner;

                int size = owner.data.IrisCount;
                items = new NesmIrisMatchDetails[size];

                IntPtr pData = owner.data.Irises;
                for (int i = 0; i != size; i++)
                {                
					items[i] = new NesmIrisMatchDetails(ref pData, owner);
                }
            }
            #endregion

            #region Internal methods

            /// <summary>
            /// Disposes each item and drops the array. Members that read items cannot be used
            /// afterwards.
            /// </summary>
            internal void Dispose()
            {
                for (int i = 0, count = items.Length; i != count; i++)
                {
                    items[i].Dispose();
                }
                items = null;
            }

            internal void Update()
            {
                for (int i = 0, count = items.Length; i != count; i++)
                {
                    items[i].Update();
                }
            }
            #endregion

            #region Public methods

            public bool Contains(NesmIrisMatchDetails value)
            {
                return IndexOf(value) != -1;
            }

            /// <summary>
            /// Compares by reference, so only an instance taken from this collection is found; null
            /// gives -1.
            /// </summary>
            public int IndexOf(NesmIrisMatchDetails value)
            {
                owner.Check();
                for (int index = 0, count = items.Length; index != count; index++)
                {
                    if (items[index] == value) return index;
                }
                return -1;
            }
            #endregion

            #region Public properties

            public NesmIrisMatchDetails this[int index]
            {
                get { owner.Check(); return items[index]; }
            }
            #endregion

            #region Explicitly implemented interfaces

            #region IList

            bool IList.IsReadOnly
            {
                get { owner.Check(); return true; }
            }

            object IList.this[int index]
            {
                get { return this[index]; }
                set { owner.Check(); throw new NotSupportedException(); }
            }

            void IList.RemoveAt(int index)
            {
                owner.Check();
                throw new NotSupportedException();
            }

            void IList.Insert(int index, object value)
            {
                owner.Check();
                throw new NotSupportedException();
            }

            void IList.Remove(object value)
            {
                owner.Check();
                throw new NotSupportedException();
            }

            /// <summary>
            /// The cast throws InvalidCastException for a value of any other type. Null passes the
            /// cast and is not found.
            /// </summary>
            bool IList.Contains(object value)
            {
                owner.Check();
                return Contains((NesmIrisMatchDetails)value);
            }

            void IList.Clear()
            {
                owner.Check();
                throw new NotSupportedException();
            }

            int IList.IndexOf(object value)
            {
                return IndexOf((NesmIrisMatchDetails)value);
            }

            int IList.Add(object value)
            {
                owner.Check();
                throw new NotSupportedException();
            }

            bool IList.IsFixedSize
            {
                get { owner.Check(); return true; }
            }
            #endregion

            #region ICollection

            bool ICollection.IsSynchronized
            {
                get { owner.Check(); return false; }
            }

            public int Count
            {
                get { owner.Check(); return items.Length; }
            }

            void ICollection.CopyTo(Array array, int index)
            {
                owner.Check();
                items.CopyTo(array, index);
            }

            object ICollection.SyncRoot
            {
                // The underlying array doubles as the synchronization object.
                get { owner.Check(); return items; }
            }
            #endregion

            #region IEnumerable

            public IEnumerator GetEnumerator()
            {
                owner.Check();
                return items.GetEnumerator();
            }
            #endregion
            #endregion
        }
    }
    #endregion
}
