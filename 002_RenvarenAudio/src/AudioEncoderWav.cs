using System;
using Renvaren.Audio.Imports;

namespace Renvaren.Audio
{
    /// <summary>
    /// Encoder for WAV files
    /// </summary>
    public class AudioEncoderWav : AudioEncoder
    {
        /// <summary>
        /// creates a new instance of the <see cref="AudioEncoderWav"/> class
        /// </summary>
        public AudioEncoderWav()
        {
            IntPtr ptr = IntPtr.Zero;
            Imports.AudioEncoder.CreateWAVEncoder(ref ptr);
            IAudioEncoder = ptr;
        }
    }
}
