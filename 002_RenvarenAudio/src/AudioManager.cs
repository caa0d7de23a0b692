/*
 * Keeps a static registry of codecs, filled once in the static constructor. Encoders and decoders
 * are picked from it either by codec or by file extension. Lookups by file name compare extensions
 * case-insensitively and throw NotSupportedException when nothing matches, while GetCodec returns
 * null instead. The Codec_* properties read fixed list indexes, so they depend on the order of the
 * Add calls.
 */
using System;
using System.Collections.Generic;

namespace Renvaren.Audio
{
	public class AudioManager
	{
		private static List<Codec> m_codecs;

		static AudioManager()
		{
			m_codecs = new List<Codec>();
			m_codecs.Add(new Codec("Waveform Audio Format", ".wav", typeof(AudioEncoderWav), typeof(AudioDecoderWav)));
			m_codecs.Add(new Codec("Renvaren Audio Format", ".raf", typeof(AudioEncoderRaf), typeof(AudioDecoderRaf)));
			m_codecs.Add(new Codec("Speex Audio Format", ".spx", typeof(AudioEncoderSpx), typeof(AudioDecoderSpx)));
			m_codecs.Add(new Codec("OGG Vorbis Audio Format", ".ogg", typeof(AudioEncoderOgg), typeof(AudioDecoderOgg)));
            m_codecs.Add(new Codec("MP3 Audio Format", ".mp3", typeof(AudioEncoderMP3), typeof(AudioDecoderMP3)));
		}

		public static AudioDecoder GetDecoder(Codec codec)
		{
			if(codec != null)
				return codec.CreateDecoder();
			else
				throw new NotSupportedException("Audio format not supported");
		}
		public static AudioDecoder GetDecoder(string fileName)
		{
			foreach (Codec codec in m_codecs)
			{
				// GetExtension keeps the dot, so "song.MP3" gives ".mp3" after lowering and equals
				// the registered ".mp3".
				if(System.IO.Path.GetExtension(fileName).ToLower() == codec.Extension.ToLower())
					return codec.CreateDecoder();
			}
			throw new NotSupportedException("Audio format not supported");
		}
		
		public static AudioEncoder GetEncoder(Codec codec)
		{
			if(codec != null)
				return codec.CreateEncoder();
			else
				throw new NotSupportedException("Audio format not supported");
		}
		public static AudioEncoder GetEncoder(string fileName)
		{
			foreach (Codec codec in m_codecs)
			{
				if(System.IO.Path.GetExtension(fileName).ToLower() == codec.Extension.ToLower())
					return codec.CreateEncoder();
			}
			throw new NotSupportedException("Audio format not supported");
		}

		public static List<Codec> Codecs
		{
			get { return m_codecs; }
		}

		public static Codec GetCodec(string extension)
		{
			foreach (Codec codec in m_codecs)
			{
				// A match only needs the given text to occur somewhere in the codec's extension,
				// so both "wav" and ".wav" find the WAV codec, and the first hit in list order
				// wins.
				if(codec.Extension.ToLower().IndexOf(extension.ToLower()) >= 0)
					return codec;
			}
			return null;
		}

		/// <summary>
		/// Index 0 is the WAV entry only because it is added first; reordering or inserting
		/// registrations shifts every one of these properties.
		/// </summary>
		public static Codec Codec_Wav { get { return m_codecs[0]; } }
		public static Codec Codec_Raf { get { return m_codecs[1]; } }
		public static Codec Codec_Spx { get { return m_codecs[2]; } }
        public static Codec Codec_Ogg { get { return m_codecs[3]; } }
        public static Codec Codec_MP3 { get { return m_codecs[4]; } }
	}
}
