/*
 * Creates the native MP3 decoder through the imported factory and keeps its pointer as the decoder
 * handle. A missing native export is rethrown with the library's MP3 error message, and the
 * original exception is kept as the inner one.
 */
using System;
using Renvaren.Audio.Imports;

using AudioDecoderAPI = Renvaren.Audio.Imports.AudioDecoder;

namespace Renvaren.Audio
{

    public class AudioDecoderMP3 : AudioDecoder
	{
		public AudioDecoderMP3()
		{
            IntPtr pointer = IntPtr.Zero;
            try
            {
                AudioDecoderAPI.CreateMP3Decoder(ref pointer);
                IAudioDecoder = pointer;
            }
            catch (MissingMethodException ex)
            {
                throw new MissingMethodException(Error.MP3ExceptionMessage, ex);
            }
        }
	}
}
