using System;

namespace Renvaren.Audio
{
	/// <summary>
	/// AudioFormatNotSupportedException
	/// </summary>
	public class AudioFormatNotSupportedException : FormatException
	{
		/// <summary>
		/// The rejected format is kept so a handler can report it or retry with another format. As
		/// a FormatException, it is also caught by existing format handlers.
		/// </summary>
		private int m_bitsPerSample;
		private byte m_channels;
		private int m_samplesPerSec;

		/// <summary>
		/// Initializes a new instance of the Renvaren.Audio.AudioFormatNotSupportedException class with a specified error message and values bits per sample, channels and samples per second. 
		/// </summary>
		/// <param name="message">
		/// The detailed exception message.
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
		public AudioFormatNotSupportedException(string message, int bitsPerSample, byte channels, int samplesPerSec) : base(message)
		{
			// The values are stored as given, with no range check.
			this.m_bitsPerSample = bitsPerSample;
			this.m_channels = channels;
			this.m_samplesPerSec = samplesPerSec;
		}
		
		/// <summary>
		/// Returns a bits per sample value.
		/// </summary>
		public int BitsPerSample
		{
			get { return m_bitsPerSample; }
		}

		/// <summary>
		/// Returns a channels value.
		/// </summary>
		public byte Channels
		{
			get { return m_channels; }
		}

		/// <summary>
		/// Returns a samples per second value.
		/// </summary>
		public int SamplesPerSec
		{
			get { return m_samplesPerSec; }
		}
	}
}
