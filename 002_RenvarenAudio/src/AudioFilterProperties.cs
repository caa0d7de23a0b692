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

		public int AverageBytesPerSecond { get { return m_averageBytesPerSecond; } }
		public short BlockAlign { get { return m_blockAlign; } }
		public short Channels { get { return m_channels; } }
		public int SampleRate { get { return m_sampleRate; } }
		public int BitsPerSample { get { return m_bitsPerSample; } }
	}
	#endregion
}
