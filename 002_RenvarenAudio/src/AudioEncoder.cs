using System;
using System.IO;
using System.Runtime.InteropServices;

using Renvaren.Audio.Internal;

using AudioEncoderAPI = Renvaren.Audio.Imports.AudioEncoder;

namespace Renvaren.Audio
{
	#region AudioEncoder
	/// <summary>
	/// Base of the audio encoders. Each subclass creates its native encoder and hands it over through IAudioEncoder.
	/// </summary>
	public abstract class AudioEncoder : IDisposable
	{
		/// <summary>
		/// Encoder messages the native encoders answer.
		/// </summary>
		private const int AEM_GETQUALITYCOUNT = 1;
		private const int AEM_FORMATSUPPORTED = 2;

		private IntPtr m_pEncoder = IntPtr.Zero;
		private NativeStream m_pAudioStream = null;
		private AudioEncoderProperties m_properties = null;

		/// <summary>
		/// Destructs an instance of the Renvaren.Audio.AudioEncoder class.
		/// </summary>
		~AudioEncoder()
		{
			Dispose(false);
		}

		/// <summary>
		/// Native encoder pointer, set by the subclass that created it.
		/// </summary>
		protected internal IntPtr IAudioEncoder
		{
			get { return m_pEncoder; }
			set { m_pEncoder = value; }
		}

		/// <summary>
		/// Prepares the encoder to write encoded audio into a stream.
		/// </summary>
		/// <param name="stream">The stream that receives the encoded audio.</param>
		/// <param name="bitsPerSample">Bits per sample.</param>
		/// <param name="channels">Channels - mono, stereo ...</param>
		/// <param name="samplesPerSec">Samples per second.</param>
		/// <param name="quality">Quality.</param>
		public virtual void Open(Stream stream, int bitsPerSample, byte channels, int samplesPerSec, byte quality)
		{
			m_properties = new AudioEncoderProperties(bitsPerSample, channels, samplesPerSec, quality);
			AudioEncoderProp prop = new AudioEncoderProp();
			m_properties.FillAudioProp(ref prop);
			m_pAudioStream = new NativeStream(stream);
			if (!AudioEncoderAPI.IAudioEncoder_Open(m_pEncoder, m_pAudioStream.IOStream, ref prop))
			{
				throw new AudioException("OpenAudioEncoder");
			}
		}

		/// <summary>
		/// Encodes a block of data with the specified length.
		/// </summary>
		/// <param name="buffer">An array that contains the block of data to encode.</param>
		/// <param name="offset">The position in the byte array to start encoding data.</param>
		/// <param name="count">The number of bytes to encode.</param>
		public virtual void EncodeFrame(byte[] buffer, int offset, int count)
		{
			GCHandle hBuffer = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				WaveHeader hdr = new WaveHeader();
				hdr.lpData = Marshal.UnsafeAddrOfPinnedArrayElement(buffer, offset);
				hdr.dwBufferLength = (uint)count;
				hdr.dwBytesRecorded = (uint)count;
				if (!AudioEncoderAPI.IAudioEncoder_EncodeFrame(m_pEncoder, ref hdr))
				{
					throw new AudioException("EncodeFrameAudioEncoder");
				}
			}
			finally
			{
				hBuffer.Free();
			}
		}

		/// <summary>
		/// Writes what is left and completes the encoded stream.
		/// </summary>
		public virtual void FinalizeEncoding()
		{
			if (!AudioEncoderAPI.IAudioEncoder_FinalizeEncoding(m_pEncoder))
			{
				throw new AudioException("FinalizeEncodingAudioEncoder");
			}
		}

		/// <summary>
		/// Returns the format the encoder was opened with, or null before Open.
		/// </summary>
		public virtual AudioEncoderProperties Properties
		{
			get { return m_properties; }
		}

		/// <summary>
		/// Checks to determine whether encoder supports the specified format.
		/// </summary>
		public virtual bool FormatSupported(int bitsPerSample, byte channels, int samplesPerSec)
		{
			return AudioEncoderAPI.IAudioEncoder_SendMessage(m_pEncoder, AEM_FORMATSUPPORTED, bitsPerSample | (channels << 16), samplesPerSec) != 0;
		}

		/// <summary>
		/// Returns number of supported quality levels.
		/// </summary>
		public virtual byte QualityCount
		{
			get { return (byte)AudioEncoderAPI.IAudioEncoder_SendMessage(m_pEncoder, AEM_GETQUALITYCOUNT, 0, 0); }
		}

		/// <summary>
		/// Releases all resources used by the encoder.
		/// </summary>
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Releases the native encoder, and the stream wrapper when disposing.
		/// </summary>
		protected virtual void Dispose(bool disposing)
		{
			if (m_pEncoder != IntPtr.Zero)
			{
				AudioEncoderAPI.IAudioEncoder_Release(m_pEncoder);
			}
			m_pEncoder = IntPtr.Zero;

			if (disposing && m_pAudioStream != null)
			{
				m_pAudioStream.Dispose();
			}
			m_pAudioStream = null;
		}
	}
	#endregion
}
