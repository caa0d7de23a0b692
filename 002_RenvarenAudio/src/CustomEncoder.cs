using System;
using System.IO;
using System.Runtime.InteropServices;
using Renvaren.Audio.Internal;

namespace Renvaren.Audio
{
	#region CustomEncoder
	/// <summary>
	/// Abstract class that implements a base for managed custom audio encoder.
	/// </summary>
	public abstract class CustomEncoder : AudioEncoder
	{
		/// <summary>
		/// Initializes a new instance of the Renvaren.Audio.CustomEncoder class.
		/// </summary>
		/// <remarks>
		/// Call the base class' Renvaren.Audio.CustomEncoder.CustomEncoder constructor at the beginning of you constructor to set the groundwork for the new encoder.
		/// <example>
		/// <code>
		/// public class MyEncoder : CustomEncoder
		///	{
		///		public MyEncoder() : base() 
		///		{
		///		}
		///	}
		/// </code>
		/// </example>
		/// </remarks>
		protected CustomEncoder() : base()
		{
			IntPtr pEncoder = IntPtr.Zero;
			// The native custom encoder is created first, so the managed callbacks below can be
			// attached to it.
			Imports.CustomEncoder.CreateCustomEncoder( ref pEncoder );
			this.IAudioEncoder = pEncoder;
			
			// functions
			this.openCallback = new OpenCallback(Native_Open);
			// Each delegate is kept in a field and rooted by a GCHandle. The collector must not
			// reclaim it while native code holds its function pointer. The handles are freed in
			// Dispose.
			this.openCallbackHandle = GCHandle.Alloc(this.openCallback);
			
			this.encodeFrameCallback = new EncodeFrameCallback(Native_EncodeFrame);
			this.encodeFrameCallbackHandle = GCHandle.Alloc(this.encodeFrameCallback);
			
			this.sendMessageCallback = new SendMessageCallback(Native_SendMessage);
			this.sendMessageCallbackHandle = GCHandle.Alloc(this.sendMessageCallback);
			
			this.getPropertiesCallback = new GetPropertiesCallback(Native_GetProperties);
			this.getPropertiesCallbackHandle = GCHandle.Alloc(this.getPropertiesCallback);
			
			this.finalizeEncodingCallback = new FinalizeEncodingCallback(Native_FinalizeEncoding);
			this.finalizeEncodingCallbackHandle = GCHandle.Alloc(this.finalizeEncodingCallback);
			
			// Function pointers are taken only after the delegates are rooted. They are then
			// handed to native code together in one struct.
			pPointers.fnOpen = Marshal.GetFunctionPointerForDelegate(openCallback);
			pPointers.fnEncodeFrame = Marshal.GetFunctionPointerForDelegate(encodeFrameCallback);
			pPointers.fnSendMessage = Marshal.GetFunctionPointerForDelegate(sendMessageCallback);
			pPointers.fnGetProperties = Marshal.GetFunctionPointerForDelegate(getPropertiesCallback);
			pPointers.fnFinalizeEncoding = Marshal.GetFunctionPointerForDelegate(finalizeEncodingCallback);
			
			Imports.CustomEncoder.CustomEncoder_SetPointers(pEncoder, ref pPointers );
			
			// One unmanaged block, sized to AudioEncoderProp, is reused by every properties
			// request and freed in Dispose.
			this.m_pProp = Marshal.AllocHGlobal(Marshal.SizeOf(m_prop)); // allocate memory
		}

		/// <summary>
		/// Destructs an instance of the Renvaren.Audio.CustomEncoder class.
		/// </summary>
		~CustomEncoder()
		{
			this.Dispose(false);
		}

		/// <summary>
		/// These signatures must match the native callback layouts set through
		/// CustomEncoder_SetPointers.
		/// </summary>
		private delegate int OpenCallback(IntPtr pStream, ref AudioEncoderProp pProp );
		private delegate int EncodeFrameCallback(ref WaveHeader pHdr );
		private delegate int SendMessageCallback(int uMsg, int wParam, int lParam );
		private delegate void GetPropertiesCallback(IntPtr pProp );
		private delegate int FinalizeEncodingCallback();

		private ManagedStream m_pAudioStream = null; // stream
		private byte[] m_buffer = null;
		
		private OpenCallback openCallback;
		private EncodeFrameCallback encodeFrameCallback;
		private SendMessageCallback sendMessageCallback;
		private GetPropertiesCallback getPropertiesCallback;
		private FinalizeEncodingCallback finalizeEncodingCallback;
		
		private GCHandle openCallbackHandle;
		private GCHandle encodeFrameCallbackHandle;
		private GCHandle sendMessageCallbackHandle;
		private GCHandle getPropertiesCallbackHandle;
		private GCHandle finalizeEncodingCallbackHandle;
		
		#region Private members
		private AudioEncoderProp m_prop = new AudioEncoderProp();
		private IntPtr	m_pProp	= IntPtr.Zero;
		private CCustomEncoderPointers	pPointers = new CCustomEncoderPointers();
		#endregion

		#region AudioEncoder methods
		/// <summary>
		/// Prepares the custom encoder for encoding.
		/// </summary>
		/// <param name="stream">
		/// A stream to be encoded.
		/// </param>
		/// <param name="bitsPerSample">
		/// Bits per sample.
		/// </param>
		/// <param name="channels">
		/// Channels - mono, stereo ...
		/// </param>
		/// <param name="samplesPerSec">
		/// Samples per second.
		/// </param>
		/// <param name="quality">
		/// Quality.
		/// </param>
		public abstract override void Open(Stream stream, int bitsPerSample, byte channels, int samplesPerSec, byte quality);
		/// <summary>
		/// Closes the custom encoder after using Renvaren.Audio.CustomEncoder.Open and finalizes encoding.
		/// </summary>
		public abstract override void FinalizeEncoding();
		/// <summary>
		/// Releases the unmanaged resources allocated by the encoder and optionally releases the managed resources.
		/// </summary>
		/// <param name="disposing">
		/// true to release both managed and unmanaged resources; false to release only unmanaged resources. 
		/// </param>
		protected override void Dispose( bool disposing )
		{
			// The handle is zeroed after release, so a second Dispose call skips the native
			// release.
			if (this.IAudioEncoder != IntPtr.Zero) 
			{
				 Imports.AudioEncoder.IAudioEncoder_Release( this.IAudioEncoder );
				this.IAudioEncoder = IntPtr.Zero;
			}

			// The stream wrapper created in Native_Open belongs to this encoder and is disposed on
			// both paths.
			if (this.m_pAudioStream!=null)
				this.m_pAudioStream.Dispose();

			this.m_pAudioStream = null;
			this.m_buffer = null;

			// The block and the handles are zeroed as they are freed, so a second Dispose frees
			// neither again.
			if (m_pProp != IntPtr.Zero)
			{
				Marshal.FreeHGlobal(m_pProp);
				m_pProp = IntPtr.Zero;
			}
			// The callback handles are freed only after the native encoder has been released
			// above.
			if (this.openCallbackHandle.IsAllocated)
				this.openCallbackHandle.Free();
			if (this.encodeFrameCallbackHandle.IsAllocated)
				this.encodeFrameCallbackHandle.Free();
			if (this.sendMessageCallbackHandle.IsAllocated)
				this.sendMessageCallbackHandle.Free();
			if (this.getPropertiesCallbackHandle.IsAllocated)
				this.getPropertiesCallbackHandle.Free();
			if (this.finalizeEncodingCallbackHandle.IsAllocated)
				this.finalizeEncodingCallbackHandle.Free();		
		}
		/// <summary>
		/// Encodes a block of data with the specified length.
		/// </summary>
		/// <param name="buffer">
		/// An array that contains the block of data to encode. 
		/// </param>
		/// <param name="offset">
		/// The position in the byte array to start encoding data. 
		/// </param>
		/// <param name="count">
		/// The number of bytes to encode. 
		/// </param>
		/// <remarks>
		/// Replace base method by overriden version.
		/// <example>
		/// <code lang="CS">
		/// public override void EncodeFrame(byte[] buffer, int offset, int count) {} // override default function
		/// public void EncodeFrame(IntPtr buffer, int offset, int count) 
		/// {
		///		if (this.m_buffer==null || this.m_buffer.Length<count) 
		///		{
		///			this.m_buffer = null;
		///			this.m_buffer = new byte[count];
		///		}
		///
		///		Marshal.Copy ( buffer, this.m_buffer, 0, count );
		///
		///		base.EncodeFrame( this.m_buffer, 0, count );
		/// }
		/// </code>
		/// </example>
		/// </remarks>
		public override void EncodeFrame(byte[] buffer, int offset, int count) {}

		/// <summary>
		/// Encode all buffers to file
		/// </summary>
		/// <param name="buffer">Buffer with raw audio samples</param>
		/// <param name="offset">Offset of first byte inside the buffer</param>
		/// <param name="count">Number of bytes to encode</param>
		public virtual void EncodeFrame(IntPtr buffer, int offset, int count)
		{
			// The buffer grows only when a frame is larger than any before it. For example, a
			// 4096-byte frame followed by a 2048-byte frame reuses the 4096-byte array with count
			// 2048.
			if (this.m_buffer==null || this.m_buffer.Length<count) 
			{
				this.m_buffer = null;
				this.m_buffer = new byte[count];
			}

			// Copies count bytes from the start of the native frame into the reused array, which
			// goes to the subclass's EncodeFrame.
			Marshal.Copy ( buffer, this.m_buffer, 0, count );
			
			EncodeFrame( this.m_buffer, 0, count );
		}
		/// <summary>
		/// Returns the new propertes of encoder that are supported by audio player.
		/// </summary>
		public abstract override AudioEncoderProperties Properties {get;}
		/// <summary>
		/// Checks to determine whether encoder supports the specified format.
		/// </summary>
		/// <param name="bitsPerSample">Bits per sample.</param>
		/// <param name="channels">Channels.</param>
		/// <param name="samplesPerSec">Samples per second.</param>
		/// <returns>
		/// Returns true if encoder supports the specified format, false otherwise.
		/// </returns>
		public abstract override bool FormatSupported(int bitsPerSample, byte channels, int samplesPerSec);
		/// <summary>
		/// Returns number of supported quality levels.
		/// </summary>
		/// <returns>
		/// This function returns the quality count if it succeeds or 0 otherwise.
		/// </returns>
		public abstract override byte QualityCount {get;}
		#endregion
	
		#region Callback functions
		private int Native_Open(IntPtr pStream, ref AudioEncoderProp pProp )
		{
			// Wraps the native stream handed in by the encoder. The wrapper is disposed in
			// Dispose.
			m_pAudioStream = new ManagedStream(pStream);
			
			// The format comes from the native wave format. Channels are narrowed to byte and the
			// sample rate to int.
			int bitsPerSample = pProp.Wfx.wBitsPerSample;
			byte channels = (byte)pProp.Wfx.nChannels;
			int samplesPerSec = (int)pProp.Wfx.nSamplesPerSec;
			byte quality = pProp.cQuality;
			
			Open( m_pAudioStream, bitsPerSample, channels, samplesPerSec, quality );
			
			// Reports success to native code whenever Open returns.
			return 1; // true
		}
	
		private int Native_EncodeFrame(ref WaveHeader pHdr ) 
		{
			// dwBytesRecorded is the number of valid bytes in this frame.
			int count = (int)pHdr.dwBytesRecorded;
			
			EncodeFrame( pHdr.lpData, 0, count );
			
			return 1; // true
		}
		
		private int Native_SendMessage(int uMsg, int wParam, int lParam ) 
		{
			// No messages are handled; every message gets 0.
			return 0; // default
		}
		
		/// <summary>
		/// pProp is a pointer slot. It receives the address of m_pProp, which stays valid until
		/// Dispose.
		/// </summary>
		private void Native_GetProperties(IntPtr pProp ) // = out
		{
			Properties.FillAudioProp(ref this.m_prop);
			// false, so nothing previously written into the block is freed before it is
			// overwritten.
			Marshal.StructureToPtr(this.m_prop, m_pProp, false);
			// The address is written at the pointer's full width.
			Marshal.WriteIntPtr(pProp, m_pProp);
		}
		
		private int Native_FinalizeEncoding() 
		{
			FinalizeEncoding();
			
			return 1; // true
		}
		#endregion
	}
	#endregion
}
