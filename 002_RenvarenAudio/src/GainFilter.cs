/*
 * Wraps a native gain filter created through the imported factory. Setting Level to a changed
 * value forwards it to the native filter as a set-level message, and the constructor starts it at
 * 50, which is sent because the field begins at 0.
 */
using System;
using Renvaren.Audio.Imports;

using AudioFilterAPI = Renvaren.Audio.Imports.AudioFilter;

namespace Renvaren.Audio
{
	public class GainFilter : AudioFilter
	{
		public GainFilter()
		{
			IntPtr pointer = IntPtr.Zero; 
			AudioFilterAPI.CreateGainFilter(ref pointer);
			IAudioFilter = pointer;

			Level = 50;
		}

		public int Level
		{
			get
			{
				return m_level;
			}
			set
			{
				if (m_level != value)
				{
					m_level = value;
					AudioFilterAPI.IAudioFilter_SendMessage(IAudioFilter, AFM_GAIN_SETLEVEL, (uint)m_level, 0);
				}
			}
		}

		private const int AFM_GAIN_SETLEVEL = 17;

		private int m_level;
	}	
}
