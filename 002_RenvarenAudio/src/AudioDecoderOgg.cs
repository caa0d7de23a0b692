using System;
using Renvaren.Audio.Imports;

namespace Renvaren.Audio
{
    /// <summary>
    /// Decoder for OGG Vorbis files
    /// </summary>
    public class AudioDecoderOgg : AudioDecoder
    {
        /// <summary>
        /// creates a new instance of the <see cref="AudioDecoderOgg"/> class
        /// </summary>
        public AudioDecoderOgg()
        {
            IntPtr ptr = IntPtr.Zero;
            Imports.AudioDecoder.CreateOGGDecoder(ref ptr);
            IAudioDecoder = ptr;
        }
    }
}
