using System;
using Renvaren.Audio.Imports;

namespace Renvaren.Audio
{
    /// <summary>
    /// Decoder for WAV files
    /// </summary>
    /// <remarks>
    /// The only option supported is the <see cref="AudioDecoder.AudioLoader"/>
    /// </remarks>
    public class AudioDecoderWav : AudioDecoder
    {
        /// <summary>
        /// creates a new instance of the <see cref="AudioDecoderWav"/> class
        /// </summary>
        public AudioDecoderWav()
        {
            IntPtr ptr = IntPtr.Zero;
            // The native call writes the new decoder pointer through ptr. Its result is not
            // checked, so IAudioDecoder stays Zero if nothing is written.
            Imports.AudioDecoder.CreateWAVDecoder(ref ptr);
            IAudioDecoder = ptr;
        }
    }
}
