using System;
using System.Text;
using Renvaren.Audio.Imports;

namespace Renvaren.Audio
{
    /// <summary>
    /// Decoder for SPX files
    /// </summary>
    /// <remarks>
    /// The only option supported is the <see cref="AudioDecoder.AudioLoader"/>
    /// </remarks>
    public class AudioDecoderSpx : AudioDecoder
    {
        /// <summary>
        /// creates a new instance of the <see cref="AudioDecoderSpx"/> class
        /// </summary>
        public AudioDecoderSpx()
        {
            IntPtr ptr = IntPtr.Zero;
            // The native call writes the new decoder pointer through ptr. Its result is not
            // checked, so IAudioDecoder stays Zero if nothing is written.
            Imports.AudioDecoder.CreateSPXDecoder(ref ptr);
            IAudioDecoder = ptr;
        }
    }
}
