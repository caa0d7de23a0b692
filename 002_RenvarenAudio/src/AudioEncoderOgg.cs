/*
 * Builds an Ogg Vorbis encoder by asking the native factory for an encoder pointer and storing it
 * as the encoder handle.
 */
using System;
using Renvaren.Audio.Imports;

using AudioEncoderAPI = Renvaren.Audio.Imports.AudioEncoder;

namespace Renvaren.Audio
{
	public class AudioEncoderOgg : AudioEncoder
	{
		public AudioEncoderOgg() : base()
		{
			IntPtr pointer = IntPtr.Zero; 
			AudioEncoderAPI.CreateOGGEncoder(ref pointer);
			IAudioEncoder = pointer;
		}
	}

}
