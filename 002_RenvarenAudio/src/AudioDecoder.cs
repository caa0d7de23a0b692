using System;
using System.IO;
using System.Runtime.InteropServices;

using Renvaren.Audio.Internal;

using AudioDecoderAPI = Renvaren.Audio.Imports.AudioDecoder;

namespace Renvaren.Audio
{
	#region AudioDecoder
	/// <summary>
	/// Base of the audio decoders. Each subclass creates its native decoder and hands it over through IAudioDecoder.
	/// </summary>
	public abstract class AudioDecoder : IDisposable
	{
		private IntPtr m_pDecoder = IntPtr.Zero;
		private NativeStream m_pAudioStream = null;

		/// <summary>
		/// Destructs an instance of the Renvaren.Audio.AudioDecoder class.
		/// </summary>
		~AudioDecoder()
		{
			Dispose(false);
		}

		/// <summary>
		/// Native decoder pointer, set by the subclass that created it.
		/// </summary>
		protected internal IntPtr IAudioDecoder
		{
			get { return m_pDecoder; }
			set { m_pDecoder = value; }
		}

		/// <summary>
		/// Opens a stream for decoding. The stream must stay open while the decoder reads it.
		/// </summary>
		/// <param name="stream">The encoded audio.</param>
		public virtual void Open(Stream stream)
		{
			m_pAudioStream = new NativeStream(stream);
			AudioDecoderProp prop = new AudioDecoderProp();
			if (!AudioDecoderAPI.IAudioDecoder_Open(m_pDecoder, m_pAudioStream.IOStream, ref prop))
			{
				throw new AudioException("OpenAudioDecoder");
			}
		}

		/// <summary>
		/// Returns the properties of the opened audio.
		/// </summary>
		public AudioDecoderProperties Properties
		{
			get
			{
				IntPtr pProp = IntPtr.Zero;
				AudioDecoderAPI.IAudioDecoder_GetProperties(m_pDecoder, ref pProp);
				if (pProp == IntPtr.Zero)
				{
					throw new AudioException("PropertiesAudioDecoder");
				}
				return new AudioDecoderProperties((AudioDecoderProp)Marshal.PtrToStructure(pProp, typeof(AudioDecoderProp)));
			}
		}

		/// <summary>
		/// Releases all resources used by the decoder.
		/// </summary>
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Releases the native decoder, and the stream wrapper when disposing.
		/// </summary>
		protected virtual void Dispose(bool disposing)
		{
			if (m_pDecoder != IntPtr.Zero)
			{
				AudioDecoderAPI.IAudioDecoder_Release(m_pDecoder);
			}
			m_pDecoder = IntPtr.Zero;

			if (disposing && m_pAudioStream != null)
			{
				m_pAudioStream.Dispose();
			}
			m_pAudioStream = null;
		}
	}
	#endregion
}
