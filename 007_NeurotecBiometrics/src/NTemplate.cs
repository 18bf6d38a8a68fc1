/*
 * Wraps a native template handle that holds optional fingers, faces and irises parts, and offers
 * static helpers that size, pack, unpack and check raw template buffers through P/Invoke into
 * NTemplate.dll. Every native int result is passed to NResult.Check. Managed arrays are pinned
 * only for the length of a native call and unpinned in finally blocks. Each instance caches one
 * wrapper per part: the constructor reads all three part handles, Add methods replace the cached
 * wrapper with the new native part, and Remove, Clear and Dispose detach and dispose wrappers
 * before or instead of native cleanup.
 */
using System;
using System.Runtime.InteropServices;

namespace Neurotec.Biometrics
{
	public class NTemplate : NObject, ICloneable
	{
		#region Nested types

		#region FingersTemplate

		/// <summary>
		/// Managed view of the parent's fingers part. It passes false as the ownership flag to its
		/// base, and keeps a back reference to the parent.
		/// </summary>
		private sealed class FingersTemplate : NFTemplate
		{
			#region Fields

			/// <summary>
			/// Non-null while the wrapper is linked to its parent; the parent sets it to null just
			/// before disposing the wrapper.
			/// </summary>
			internal NTemplate owner;

			#endregion

			#region Construction

			public FingersTemplate(IntPtr handle, NTemplate owner)
				: base(handle, false)
			{
				this.owner = owner;
			}

			#endregion

			#region Properites

			/// <summary>
			/// Reports true while the parent link is set, so the value changes when
			/// RemoveFingersInternal clears the owner.
			/// </summary>
			protected override bool IsOwned
			{
				get
				{
					return owner != null;
				}
			}

			#endregion
		}

		#endregion

		#region FacesTemplate

		/// <summary>
		/// Managed view of the parent's faces part, built the same way as FingersTemplate: false
		/// ownership flag to the base plus a parent back reference.
		/// </summary>
		private sealed class FacesTemplate : NLTemplate
		{
			#region Fields

			/// <summary>
			/// Non-null while linked; RemoveFacesInternal clears it before Dispose.
			/// </summary>
			internal NTemplate owner;

			#endregion

			#region Construction

			public FacesTemplate(IntPtr handle, NTemplate owner)
				: base(handle, false)
			{
				this.owner = owner;
			}

			#endregion

			#region Properites

			protected override bool IsOwned
			{
				get
				{
					return owner != null;
				}
			}

			#endregion
		}

		#endregion

		#region IrisesTemplate

		/// <summary>
		/// Managed view of the parent's irises part, built the same way as the other two part
		/// wrappers.
		/// </summary>
		private sealed class IrisesTemplate : NETemplate
		{
			#region Fields

			/// <summary>
			/// Non-null while linked; RemoveIrisesInternal clears it before Dispose.
			/// </summary>
			internal NTemplate owner;

			#endregion

			#region Construction

			public IrisesTemplate(IntPtr handle, NTemplate owner)
				: base(handle, false)
			{
				this.owner = owner;
			}

			#endregion

			#region Properites

			protected override bool IsOwned
			{
				get
				{
					return owner != null;
				}
			}

			#endregion
		}

		#endregion

		#endregion

		#region Public fields

		/// <summary>
		/// Every DllImport in this class binds to this library name.
		/// </summary>
		public const string DllName = "NTemplate.dll";

		#endregion
		
		#region Private fields

		/// <summary>
		/// Cached part wrappers; null means the native template reported no such part (a zero
		/// handle).
		/// </summary>
		private FingersTemplate fingers;
		private FacesTemplate faces;
		private IrisesTemplate irises;

		#endregion

		#region Private methods

		[DllImport(NTemplate.DllName, CharSet = CharSet.Unicode)]
		private static extern int NTemplateGetInfo(NLibraryInfo value);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateCalculateSize(UIntPtr fingersTemplateSize, UIntPtr facesTemplateSize, UIntPtr irisesTemplateSize, out UIntPtr size);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplatePack(IntPtr fingersTemplate, UIntPtr fingersTemplateSize, IntPtr facesTemplate, UIntPtr facesTemplateSize, IntPtr irisesTemplate, UIntPtr irisesTemplateSize, IntPtr buffer, UIntPtr bufferSize, out UIntPtr size);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateUnpack(IntPtr buffer, UIntPtr bufferSize, out byte majorVersion, out byte minorVersion, out uint size, out byte headerSize, out IntPtr fingersTemplate, out UIntPtr fingersTemplateSize, out IntPtr facesTemplate, out UIntPtr facesTemplateSize, out IntPtr irisesTemplate, out UIntPtr irisesTemplateSize);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateCheck(IntPtr buffer, UIntPtr bufferSize);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateCreate(out IntPtr hTemplate);

		/// <summary>
		/// The info struct is marked [Out], so the native side fills it; the no-info Create
		/// overload passes null here.
		/// </summary>
		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateCreateFromMemory(IntPtr buffer, UIntPtr bufferSize, uint flags, [Out][MarshalAs(UnmanagedType.LPStruct)] NTemplateInfo.InfoData info, out IntPtr hTemplate);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern void NTemplateFree(IntPtr hTemplate);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateGetFingers(IntPtr hTemplate, out IntPtr value);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateAddFingers(IntPtr hTemplate, out IntPtr hFingers);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateAddFingersFromMemory(IntPtr hTemplate, IntPtr buffer, UIntPtr bufferSize, uint flags, out IntPtr hFingers);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateAddFingersCopy(IntPtr hTemplate, IntPtr hSrcFingers, out IntPtr hFingers);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateRemoveFingers(IntPtr hTemplate);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateGetFaces(IntPtr hTemplate, out IntPtr value);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateAddFaces(IntPtr hTemplate, out IntPtr hFaces);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateAddFacesFromMemory(IntPtr hTemplate, IntPtr buffer, UIntPtr bufferSize, uint flags, out IntPtr hFaces);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateAddFacesCopy(IntPtr hTemplate, IntPtr hSrcFaces, out IntPtr hFaces);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateRemoveFaces(IntPtr hTemplate);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateGetIrises(IntPtr hTemplate, out IntPtr value);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateAddIrises(IntPtr hTemplate, out IntPtr hIrises);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateAddIrisesFromMemory(IntPtr hTemplate, IntPtr buffer, UIntPtr bufferSize, uint flags, out IntPtr hIrises);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateAddIrisesCopy(IntPtr hTemplate, IntPtr hSrcIrises, out IntPtr hIrises);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateRemoveIrises(IntPtr hTemplate);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateClear(IntPtr hTemplate);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateClone(IntPtr hTemplate, out IntPtr hClonedTemplate);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateGetSize(IntPtr hTemplate, uint flags, out UIntPtr size);

		[DllImport(NTemplate.DllName, CharSet = CharSet.Ansi)]
		private static extern int NTemplateSaveToMemory(IntPtr hTemplate, IntPtr buffer, UIntPtr bufferSize, uint flags, out UIntPtr size);

		/// <summary>
		/// Creates an empty native template and returns its raw handle; the caller's constructor
		/// takes ownership.
		/// </summary>
		private static IntPtr Create()
		{
			IntPtr h;
			NResult.Check(NTemplateCreate(out h));
			return h;
		}

		private static IntPtr Create(IntPtr buffer, int bufferSize, uint flags, out NTemplateInfo info)
		{
			// The check comes before the uint cast, because -1 would otherwise reach native code
			// as 4294967295.
			if (bufferSize < 0)
			{
				throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			}

			// Allocated empty so the native call can fill it; it is then wrapped as NTemplateInfo
			// and returned through the out parameter.
			NTemplateInfo.InfoData data = new NTemplateInfo.InfoData();

			IntPtr h;
			NResult.Check(NTemplateCreateFromMemory(buffer, new UIntPtr((uint)bufferSize), flags, data, out h));

			info = new NTemplateInfo(data, true);
			return h;
		}

		private static IntPtr Create(byte[] buffer, uint flags, out NTemplateInfo info)
		{
			if (buffer == null)
			{
				throw new ArgumentNullException("buffer");
			}

			// Pinning keeps the GC from moving the array while native code reads through its
			// address; the finally block unpins it even when NResult.Check throws.
			GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return Create(bufferHandle.AddrOfPinnedObject(), buffer.Length, flags, out info);
			}
			finally
			{
				bufferHandle.Free();
			}
		}

		private static IntPtr Create(IntPtr buffer, int bufferSize, uint flags)
		{
			if (bufferSize < 0)
			{
				throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			}

			IntPtr h;
			// Passing null for the info struct asks for no header information.
			NResult.Check(NTemplateCreateFromMemory(buffer, new UIntPtr((uint)bufferSize), flags, null, out h));
			return h;
		}

		private static IntPtr Create(byte[] buffer, uint flags)
		{
			if (buffer == null)
			{
				throw new ArgumentNullException("buffer");
			}

			GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return Create(bufferHandle.AddrOfPinnedObject(), buffer.Length, flags);
			}
			finally
			{
				bufferHandle.Free();
			}
		}

		#endregion

		#region Public static methods

		/// <summary>
		/// Delegates to NLibraryInfo.Retrieve, handing it the native getter that fills the library
		/// info object.
		/// </summary>
		public static NLibraryInfo GetInfo()
		{
			return NLibraryInfo.Retrieve(NTemplateGetInfo);
		}

		/// <summary>
		/// Returns the packed buffer size that the native code reports for the three part sizes.
		/// All three must be non-negative, and a zero size is allowed.
		/// </summary>
		public static int CalculateSize(int fingersTemplateSize, int facesTemplateSize, int irisesTemplateSize)
		{
			if (fingersTemplateSize < 0)
			{
				throw new ArgumentOutOfRangeException("fingersTemplateSize", "fingersTemplateSize is less than zero");
			}

			if (facesTemplateSize < 0)
			{
				throw new ArgumentOutOfRangeException("facesTemplateSize", "facesTemplateSize is less than zero");
			}

			if (irisesTemplateSize < 0)
			{
				throw new ArgumentOutOfRangeException("irisesTemplateSize", "irisesTemplateSize is less than zero");
			}

			UIntPtr size;
			NResult.Check(NTemplateCalculateSize(new UIntPtr((uint)fingersTemplateSize), new UIntPtr((uint)facesTemplateSize), new UIntPtr((uint)irisesTemplateSize), out size));
			// The native size goes through uint to int, so a result above int.MaxValue would turn
			// negative.
			return (int)size.ToUInt32();
		}

		/// <summary>
		/// Computes the packed size first, allocates exactly that many bytes, packs into the pinned
		/// buffer, and then requires the native packed size to equal the computed one. For example,
		/// if CalculateSize reports 500, the buffer is 500 bytes and a pack that writes 498 throws.
		/// </summary>
		public static byte[] Pack(IntPtr fingersTemplate, int fingersTemplateSize, IntPtr facesTemplate, int facesTemplateSize, IntPtr irisesTemplate, int irisesTemplateSize)
		{
			if (fingersTemplateSize < 0)
			{
				throw new ArgumentOutOfRangeException("fingersTemplateSize", "fingersTemplateSize is less than zero");
			}

			if (facesTemplateSize < 0)
			{
				throw new ArgumentOutOfRangeException("facesTemplateSize", "facesTemplateSize is less than zero");
			}

			if (irisesTemplateSize < 0)
			{
				throw new ArgumentOutOfRangeException("irisesTemplateSize", "irisesTemplateSize is less than zero");
			}

			UIntPtr fingersSize = new UIntPtr((uint)fingersTemplateSize);
			UIntPtr facesSize = new UIntPtr((uint)facesTemplateSize);
			UIntPtr irisesSize = new UIntPtr((uint)irisesTemplateSize);

			UIntPtr size;
			NResult.Check(NTemplateCalculateSize(fingersSize, facesSize, irisesSize, out size));
			byte[] buffer = new byte[(int)size.ToUInt32()];

			GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				UIntPtr packedSize;
				NResult.Check(NTemplatePack(fingersTemplate, fingersSize, facesTemplate, facesSize, irisesTemplate, irisesSize, bufferHandle.AddrOfPinnedObject(), size, out packedSize));
				// A mismatch throws, so callers never receive an array with unused trailing bytes.
				if (size != packedSize)
				{
					throw new Exception("Packed and calculated size of NTemplate do not match");
				}
			}
			finally
			{
				bufferHandle.Free();
			}

			return buffer;
		}

		/// <summary>
		/// A null part array is given a length of 0; each array is pinned for the duration of the
		/// pointer-based Pack call.
		/// </summary>
		public static byte[] Pack(byte[] fingersTemplate, byte[] facesTemplate, byte[] irisesTemplate)
		{
			GCHandle fingersHandle = GCHandle.Alloc(fingersTemplate, GCHandleType.Pinned);
			GCHandle facesHandle = GCHandle.Alloc(facesTemplate, GCHandleType.Pinned);
			GCHandle irisesHandle = GCHandle.Alloc(irisesTemplate, GCHandleType.Pinned);
			int fingersTemplateLength = fingersTemplate == null ? 0 : fingersTemplate.Length;
			int facesTemplateLength = facesTemplate == null ? 0 : facesTemplate.Length;
			int irisesTemplateLength = irisesTemplate == null ? 0 : irisesTemplate.Length;
			try
			{
				return Pack(fingersHandle.AddrOfPinnedObject(), fingersTemplateLength, facesHandle.AddrOfPinnedObject(), facesTemplateLength, irisesHandle.AddrOfPinnedObject(), irisesTemplateLength);
			}
			finally
			{
				fingersHandle.Free();
				facesHandle.Free();
				irisesHandle.Free();
			}
		}

		/// <summary>
		/// Native unpack reports a version, a total size and a header size, plus a pointer and size
		/// for each part; each UIntPtr size is narrowed to int through uint.
		/// </summary>
		public static void Unpack(IntPtr buffer, int bufferSize, out byte majorVersion, out byte minorVersion, out uint size, out byte headerSize, out IntPtr fingersTemplate, out int fingersTemplateSize, out IntPtr facesTemplate, out int facesTemplateSize, out IntPtr irisesTemplate, out int irisesTemplateSize)
		{
			UIntPtr fingersSize;
			UIntPtr facesSize;
			UIntPtr irisesSize;

			NResult.Check(NTemplateUnpack(buffer, new UIntPtr((uint)bufferSize), out majorVersion, out minorVersion, out size, out headerSize, out fingersTemplate, out fingersSize, out facesTemplate, out facesSize, out irisesTemplate, out irisesSize));
			fingersTemplateSize = (int)fingersSize.ToUInt32();
			facesTemplateSize = (int)facesSize.ToUInt32();
			irisesTemplateSize = (int)irisesSize.ToUInt32();
		}

		/// <summary>
		/// Copies each part into a new managed array of the reported length. A zero pointer for a
		/// part means that part is absent, and its output array is set to null rather than an empty
		/// array.
		/// </summary>
		public static void Unpack(IntPtr buffer, int bufferSize, out byte majorVersion, out byte minorVersion, out uint size, out byte headerSize, out byte[] fingersTemplate, out byte[] facesTemplate, out byte[] irisesTemplate)
		{
			IntPtr fingersBuffer;
			IntPtr facesBuffer;
			IntPtr irisesBuffer;
			int fingersLength;
			int facesLength;
			int irisesLength;

			Unpack(buffer, bufferSize, out majorVersion, out minorVersion, out size, out headerSize, out fingersBuffer, out fingersLength, out facesBuffer, out facesLength, out irisesBuffer, out irisesLength);

			if (fingersBuffer != IntPtr.Zero)
			{
				fingersTemplate = new byte[fingersLength];
				Marshal.Copy(fingersBuffer, fingersTemplate, 0, fingersLength);
			}
			else
			{
				fingersTemplate = null;
			}
			if (facesBuffer != IntPtr.Zero)
			{
				facesTemplate = new byte[facesLength];
				Marshal.Copy(facesBuffer, facesTemplate, 0, facesLength);
			}
			else
			{
				facesTemplate = null;
			}
			if (irisesBuffer != IntPtr.Zero)
			{
				irisesTemplate = new byte[irisesLength];
				Marshal.Copy(irisesBuffer, irisesTemplate, 0, irisesLength);
			}
			else
			{
				irisesTemplate = null;
			}
		}

		/// <summary>
		/// Pins the managed buffer and forwards it to the pointer overload. The pointers returned
		/// for the parts are whatever the native unpack reports for that pinned address.
		/// </summary>
		public static void Unpack(byte[] buffer, out byte majorVersion, out byte minorVersion, out uint size, out byte headerSize, out IntPtr fingersTemplate, out int fingersTemplateSize, 
			out IntPtr facesTemplate, out int facesTemplateSize, out IntPtr irisesTemplate, out int irisesTemplateSize)
		{
			if (buffer == null)
			{
				throw new ArgumentNullException("buffer");
			}

			GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				Unpack(bufferHandle.AddrOfPinnedObject(), buffer.Length, out majorVersion, out minorVersion, out size, out headerSize, out fingersTemplate, out fingersTemplateSize, 
					out facesTemplate, out facesTemplateSize, out irisesTemplate, out irisesTemplateSize);
			}
			finally
			{
				bufferHandle.Free();
			}
		}

		/// <summary>
		/// Pins the buffer while the parts are copied out, so every returned array is independent
		/// of the input once this method returns.
		/// </summary>
		public static void Unpack(byte[] buffer, out byte majorVersion, out byte minorVersion, out uint size, out byte headerSize, out byte[] fingersTemplate, out byte[] facesTemplate, out byte[] irisesTemplate)
		{
			if (buffer == null)
			{
				throw new ArgumentNullException("buffer");
			}

			GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				Unpack(bufferHandle.AddrOfPinnedObject(), buffer.Length, out majorVersion, out minorVersion, out size, out headerSize, out fingersTemplate, out facesTemplate, out irisesTemplate);
			}
			finally
			{
				bufferHandle.Free();
			}
		}

		/// <summary>
		/// Asks the native code to validate the buffer; the only outcome is NResult.Check throwing
		/// on an error code.
		/// </summary>
		public static void Check(IntPtr buffer, int bufferSize)
		{
			if (bufferSize < 0)
			{
				throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			}

			NResult.Check(NTemplateCheck(buffer, new UIntPtr((uint)bufferSize)));
		}

		public static void Check(byte[] buffer)
		{
			if (buffer == null)
			{
				throw new ArgumentNullException("buffer");
			}

			GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				Check(bufferHandle.AddrOfPinnedObject(), buffer.Length);
			}
			finally
			{
				bufferHandle.Free();
			}
		}

		#endregion

		#region Public static methods

		/// <summary>
		/// The one-argument form makes the new wrapper own the handle, so disposing it frees the
		/// native template.
		/// </summary>
		public static NTemplate FromHandle(IntPtr handle)
		{
			return FromHandle(handle, true);
		}

		public static NTemplate FromHandle(IntPtr handle, bool ownsHandle)
		{
			return new NTemplate(handle, ownsHandle);
		}

		#endregion

		#region Protected constructor

		/// <summary>
		/// Every constructor path ends here. It reads the three part handles from the native
		/// template and wraps each non-zero one, so a template loaded from memory exposes its
		/// existing parts right away.
		/// </summary>
		protected NTemplate(IntPtr handle, bool ownsHandle)
			: base(handle, ownsHandle)
		{
			IntPtr fingersHandle;
			NResult.Check(NTemplateGetFingers(handle, out fingersHandle));
			SetFingers(fingersHandle);

			IntPtr facesHandle;
			NResult.Check(NTemplateGetFaces(handle, out facesHandle));
			SetFaces(facesHandle);

			IntPtr irisesHandle;
			NResult.Check(NTemplateGetIrises(handle, out irisesHandle));
			SetIrises(irisesHandle);
		}

		#endregion

		#region Private methods

		/// <summary>
		/// A zero handle clears the cache to null; otherwise a new wrapper linked to this template
		/// is cached and returned.
		/// </summary>
		private NFTemplate SetFingers(IntPtr hFingers)
		{
			fingers = hFingers == IntPtr.Zero ? null : new FingersTemplate(hFingers, this);
			return fingers;
		}

		/// <summary>
		/// The owner link is cleared before Dispose so the wrapper no longer reports itself as
		/// owned. The field is nulled so the Fingers property returns null afterwards.
		/// </summary>
		private void RemoveFingersInternal()
		{
			if (fingers != null)
			{
				fingers.owner = null;
				fingers.Dispose();
				fingers = null;
			}
		}

		private NLTemplate SetFaces(IntPtr hFaces)
		{
			faces = hFaces == IntPtr.Zero ? null : new FacesTemplate(hFaces, this);
			return faces;
		}

		private void RemoveFacesInternal()
		{
			if (faces != null)
			{
				faces.owner = null;
				faces.Dispose();
				faces = null;
			}
		}

		private NETemplate SetIrises(IntPtr hIrises)
		{
			irises = hIrises == IntPtr.Zero ? null : new IrisesTemplate(hIrises, this);
			return irises;
		}

		private void RemoveIrisesInternal()
		{
			if (irises != null)
			{
				irises.owner = null;
				irises.Dispose();
				irises = null;
			}
		}

		/// <summary>
		/// Detaches and disposes all three cached wrappers but leaves the native template
		/// unchanged; Clear and Dispose(true) call it.
		/// </summary>
		private void ClearInternal()
		{
			RemoveFingersInternal();
			RemoveFacesInternal();
			RemoveIrisesInternal();
		}

		#endregion

		#region Public constructors

		public NTemplate()
			: this(Create(), true)
		{
		}

		/// <summary>
		/// The no-flags overloads pass 0 as the flags value.
		/// </summary>
		public NTemplate(IntPtr buffer, int bufferLength)
			: this(Create(buffer, bufferLength, 0), true)
		{
		}

		public NTemplate(IntPtr buffer, int bufferLength, uint flags)
			: this(Create(buffer, bufferLength, flags), true)
		{
		}

		/// <summary>
		/// Forwards with flags 0 to the overload that also returns the parsed header info.
		/// </summary>
		public NTemplate(IntPtr buffer, int bufferLength, out NTemplateInfo info)
			: this(buffer, bufferLength, 0, out info)
		{
		}

		public NTemplate(IntPtr buffer, int bufferLength, uint flags, out NTemplateInfo info)
			: this(Create(buffer, bufferLength, flags, out info), true)
		{
		}

		public NTemplate(byte[] buffer)
			: this(Create(buffer, 0), true)
		{
		}

		public NTemplate(byte[] buffer, uint flags)
			: this(Create(buffer, flags), true)
		{
		}

		public NTemplate(byte[] buffer, out NTemplateInfo info)
			: this(buffer, 0, out info)
		{
		}

		public NTemplate(byte[] buffer, uint flags, out NTemplateInfo info)
			: this(Create(buffer, flags, out info), true)
		{
		}

		#endregion

		#region Public methods

		/// <summary>
		/// Asks the native template for a new empty fingers part and caches the wrapper for the
		/// returned handle. GC.KeepAlive keeps this object, and so its handle, reachable until the
		/// native call returns.
		/// </summary>
		public NFTemplate AddFingers()
		{
			IntPtr hFingers;
			NResult.Check(NTemplateAddFingers(Handle, out hFingers));
			GC.KeepAlive(this);
			return SetFingers(hFingers);
		}

		public NFTemplate AddFingers(byte[] buffer)
		{
			return AddFingers(buffer, 0);
		}

		/// <summary>
		/// Adds a fingers part parsed from the buffer's full length with the given flags; the
		/// buffer is pinned only during the native call.
		/// </summary>
		public NFTemplate AddFingers(byte[] buffer, uint flags)
		{
			if (buffer == null)
			{
				throw new ArgumentNullException("buffer");
			}

			GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				IntPtr hFingers;
				NResult.Check(NTemplateAddFingersFromMemory(Handle, bufferHandle.AddrOfPinnedObject(), new UIntPtr((uint)buffer.Length), flags, out hFingers));
				GC.KeepAlive(this);
				return SetFingers(hFingers);
			}
			finally
			{
				bufferHandle.Free();
			}
		}

		/// <summary>
		/// Copies the source's native fingers part into this template; both objects are kept alive
		/// until the native copy finishes.
		/// </summary>
		public NFTemplate AddFingersCopy(NFTemplate srcFingers)
		{
			if (srcFingers == null)
			{
				throw new ArgumentNullException("srcFingers");
			}

			IntPtr hFingers;
			NResult.Check(NTemplateAddFingersCopy(Handle, srcFingers.Handle, out hFingers));
			GC.KeepAlive(this);
			GC.KeepAlive(srcFingers);
			return SetFingers(hFingers);
		}

		/// <summary>
		/// The managed wrapper is disposed first, then the native part is removed; the wrapper is
		/// already gone when the native call runs.
		/// </summary>
		public void RemoveFingers()
		{
			RemoveFingersInternal();
			NResult.Check(NTemplateRemoveFingers(Handle));
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Faces counterpart of AddFingers: a new native part, wrapped and cached as the Faces
		/// value.
		/// </summary>
		public NLTemplate AddFaces()
		{
			IntPtr hFaces;
			NResult.Check(NTemplateAddFaces(Handle, out hFaces));
			GC.KeepAlive(this);
			return SetFaces(hFaces);
		}

		public NLTemplate AddFaces(byte[] buffer)
		{
			return AddFaces(buffer, 0);
		}

		/// <summary>
		/// Adds a faces part parsed from the buffer's full length with the given flags.
		/// </summary>
		public NLTemplate AddFaces(byte[] buffer, uint flags)
		{
			if (buffer == null)
			{
				throw new ArgumentNullException("buffer");
			}

			GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				IntPtr hFaces;
				NResult.Check(NTemplateAddFacesFromMemory(Handle, bufferHandle.AddrOfPinnedObject(), new UIntPtr((uint)buffer.Length), flags, out hFaces));
				GC.KeepAlive(this);
				return SetFaces(hFaces);
			}
			finally
			{
				bufferHandle.Free();
			}
		}

		/// <summary>
		/// Copies the source faces part natively and caches a wrapper for the new part in this
		/// template.
		/// </summary>
		public NLTemplate AddFacesCopy(NLTemplate srcFaces)
		{
			if (srcFaces == null)
			{
				throw new ArgumentNullException("srcFaces");
			}

			IntPtr hFaces;
			NResult.Check(NTemplateAddFacesCopy(Handle, srcFaces.Handle, out hFaces));
			GC.KeepAlive(this);
			GC.KeepAlive(srcFaces);
			return SetFaces(hFaces);
		}

		/// <summary>
		/// Disposes the cached faces wrapper, then removes the native faces part.
		/// </summary>
		public void RemoveFaces()
		{
			RemoveFacesInternal();
			NResult.Check(NTemplateRemoveFaces(Handle));
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Irises counterpart of AddFingers: a new native part, wrapped and cached as the Irises
		/// value.
		/// </summary>
		public NETemplate AddIrises()
		{
			IntPtr hIrises;
			NResult.Check(NTemplateAddIrises(Handle, out hIrises));
			GC.KeepAlive(this);
			return SetIrises(hIrises);
		}

		public NETemplate AddIrises(byte[] buffer)
		{
			return AddIrises(buffer, 0);
		}

		/// <summary>
		/// Adds an irises part parsed from the buffer's full length with the given flags.
		/// </summary>
		public NETemplate AddIrises(byte[] buffer, uint flags)
		{
			if (buffer == null)
			{
				throw new ArgumentNullException("buffer");
			}

			GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				IntPtr hIrises;
				NResult.Check(NTemplateAddIrisesFromMemory(Handle, bufferHandle.AddrOfPinnedObject(), new UIntPtr((uint)buffer.Length), flags, out hIrises));
				GC.KeepAlive(this);
				return SetIrises(hIrises);
			}
			finally
			{
				bufferHandle.Free();
			}
		}

		/// <summary>
		/// Copies the source irises part natively and caches a wrapper for the new part in this
		/// template.
		/// </summary>
		public NETemplate AddIrisesCopy(NETemplate srcIrises)
		{
			if (srcIrises == null)
			{
				throw new ArgumentNullException("srcIrises");
			}

			IntPtr hIrises;
			NResult.Check(NTemplateAddIrisesCopy(Handle, srcIrises.Handle, out hIrises));
			GC.KeepAlive(this);
			GC.KeepAlive(srcIrises);
			return SetIrises(hIrises);
		}

		/// <summary>
		/// Disposes the cached irises wrapper, then removes the native irises part.
		/// </summary>
		public void RemoveIrises()
		{
			RemoveIrisesInternal();
			NResult.Check(NTemplateRemoveIrises(Handle));
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Disposes all cached wrappers before the native clear, so every part property returns
		/// null afterwards.
		/// </summary>
		public void Clear()
		{
			ClearInternal();
			NResult.Check(NTemplateClear(Handle));
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Returns the serialized size for the given flags, which Save(uint) uses to size its
		/// array.
		/// </summary>
		public int GetSize(uint flags)
		{
			UIntPtr size;
			NResult.Check(NTemplateGetSize(Handle, flags, out size));
			GC.KeepAlive(this);
			return (int)size.ToUInt32();
		}

		public int GetSize()
		{
			return GetSize(0);
		}

		/// <summary>
		/// Writes into the caller's buffer and returns the size the native save reports.
		/// </summary>
		public int Save(IntPtr buffer, int bufferSize, uint flags)
		{
			if (bufferSize < 0)
			{
				throw new ArgumentOutOfRangeException("bufferSize", "bufferSize is less than zero");
			}

			UIntPtr size;
			NResult.Check(NTemplateSaveToMemory(Handle, buffer, new UIntPtr((uint)bufferSize), flags, out size));
			GC.KeepAlive(this);
			return (int)(uint)size;
		}

		public int Save(byte[] buffer, uint flags)
		{
			// A null array becomes a zero pointer with size 0, and the native call's reported size
			// is returned.
			if (buffer == null)
			{
				return Save(IntPtr.Zero, 0, flags);
			}

			GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return Save(bufferHandle.AddrOfPinnedObject(), buffer.Length, flags);
			}
			finally
			{
				bufferHandle.Free();
			}
		}

		/// <summary>
		/// Sizes the array with GetSize, saves into it, and throws unless the written size matches.
		/// For example, with GetSize returning 1200, exactly 1200 bytes must be written.
		/// </summary>
		public byte[] Save(uint flags)
		{
			int size = GetSize(flags);
			byte[] buffer = new byte[size];
			if (Save(buffer, flags) != size)
			{
				throw new Exception("Packed and calculated size of NTemplate do not match");
			}
			return buffer;
		}

		public int Save(IntPtr buffer, int bufferSize)
		{
			return Save(buffer, bufferSize, 0);
		}

		public int Save(byte[] buffer)
		{
			return Save(buffer, 0);
		}

		public byte[] Save()
		{
			return Save(0);
		}

		#endregion

		#region Public properties

		/// <summary>
		/// Returns the wrapper cached by the constructor or the last Add or Remove call, not a
		/// fresh native query; base.Check runs first.
		/// </summary>
		public NFTemplate Fingers
		{
			get
			{
				base.Check();
				return fingers;
			}
		}

		public NLTemplate Faces
		{
			get
			{
				base.Check();
				return faces;
			}
		}

		public NETemplate Irises
		{
			get
			{
				base.Check();
				return irises;
			}
		}

		#endregion

		#region Protected methods

		/// <summary>
		/// Releases the native template when the base class frees an owned handle.
		/// </summary>
		protected override void FreeHandle(IntPtr handle)
		{
			NTemplateFree(handle);
		}

		protected override void Dispose(bool disposing)
		{
			// Part wrappers are disposed only on an explicit dispose; on the finalizer path the
			// references are just dropped.
			if (disposing)
			{
				ClearInternal();
			}

			fingers = null;
			faces = null;
			irises = null;
			base.Dispose(disposing);
		}

		#endregion

		#region ICloneable Members

		/// <summary>
		/// The native clone gets a new owned wrapper whose constructor reads its own part handles,
		/// so no part wrappers are shared with this instance.
		/// </summary>
		public object Clone()
		{
			IntPtr h;
			NResult.Check(NTemplateClone(Handle, out h));
			GC.KeepAlive(this);
			return new NTemplate(h, true);
		}

		#endregion
	}
}
