using System;
using Renvaren.Audio.Imports;

namespace Renvaren.Audio
{
    /// <summary>
    /// Encoder for Speex files
    /// </summary>
    public class AudioEncoderSpx : AudioEncoder
    {
        /// <summary>
        /// creates a new instance of the <see cref="AudioEncoderSpx"/> class
        /// </summary>
        public AudioEncoderSpx()
        {
            IntPtr ptr = IntPtr.Zero;
            Imports.AudioEncoder.CreateSPXEncoder(ref ptr);
            IAudioEncoder = ptr;
        }
    }
}
