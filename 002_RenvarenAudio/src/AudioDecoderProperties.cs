using Renvaren.Audio.Internal;

namespace Renvaren.Audio
{
	#region AudioDecoderProperties
	/// <summary>
	/// Properties of the audio opened by a decoder.
	/// </summary>
	public class AudioDecoderProperties
	{
		private AudioDecoderProp m_prop;

		internal AudioDecoderProperties(AudioDecoderProp prop)
		{
			m_prop = prop;
		}

		/// <summary>
		/// Length of the audio in milliseconds.
		/// </summary>
		public int TotalTime
		{
			get { return (int)m_prop.dwTotalTime; }
		}
	}
	#endregion
}
