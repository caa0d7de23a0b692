using Renvaren.Audio.Internal;

namespace Renvaren.Audio
{
	#region AudioEncoderProperties
	/// <summary>
	/// Format of the audio an encoder takes.
	/// </summary>
	public class AudioEncoderProperties
	{
		private int m_bitsPerSample;
		private byte m_channels;
		private int m_samplesPerSec;
		private byte m_quality;

		/// <summary>
		/// Initializes a new instance of the Renvaren.Audio.AudioEncoderProperties class.
		/// </summary>
		public AudioEncoderProperties(int bitsPerSample, byte channels, int samplesPerSec, byte quality)
		{
			m_bitsPerSample = bitsPerSample;
			m_channels = channels;
			m_samplesPerSec = samplesPerSec;
			m_quality = quality;
		}

		/// <summary>
		/// Fills the native PCM format, with block align and byte rate computed from it.
		/// </summary>
		internal void FillAudioProp(ref AudioEncoderProp prop)
		{
			prop.Wfx.wFormatTag = 1; //WAV_FORMAT_PCM;
			prop.Wfx.wBitsPerSample = (ushort)m_bitsPerSample;
			prop.Wfx.nChannels = m_channels;
			prop.Wfx.nSamplesPerSec = (uint)m_samplesPerSec;
			prop.Wfx.nBlockAlign = (ushort)(m_channels * m_bitsPerSample / 8);
			prop.Wfx.nAvgBytesPerSec = prop.Wfx.nSamplesPerSec * prop.Wfx.nBlockAlign;
			prop.Wfx.cbSize = 0;
			prop.cQuality = m_quality;
		}
	}
	#endregion
}
