namespace Renvaren.Audio
{
	#region AudioFilterProperties
	/// <summary>
	/// Format of the audio a filter is applied to.
	/// </summary>
	public class AudioFilterProperties
	{
		private int m_averageBytesPerSecond;
		private short m_blockAlign;
		private short m_channels;
		private int m_sampleRate;
		private int m_bitsPerSample;

		/// <summary>
		/// Initializes a new instance of the Renvaren.Audio.AudioFilterProperties class.
		/// </summary>
		public AudioFilterProperties(int averageBytesPerSecond, short blockAlign, short channels, int sampleRate, int bitsPerSample)
		{
			m_averageBytesPerSecond = averageBytesPerSecond;
			m_blockAlign = blockAlign;
			m_channels = channels;
			m_sampleRate = sampleRate;
			m_bitsPerSample = bitsPerSample;
		}

		/// <summary>
		/// Bytes per second.
		/// </summary>
		public int AverageBytesPerSecond { get { return m_averageBytesPerSecond; } }
		/// <summary>
		/// Bytes per sample frame, all channels.
		/// </summary>
		public short BlockAlign { get { return m_blockAlign; } }
		/// <summary>
		/// Channels - mono, stereo ...
		/// </summary>
		public short Channels { get { return m_channels; } }
		/// <summary>
		/// Samples per second.
		/// </summary>
		public int SampleRate { get { return m_sampleRate; } }
		/// <summary>
		/// Bits per sample.
		/// </summary>
		public int BitsPerSample { get { return m_bitsPerSample; } }
	}
	#endregion
}
