/*
 * Round-trips a generated tone through each built-in codec and checks the decoded length. It also
 * checks that WAV output keeps the PCM bytes unchanged at its end, and that decoding random bytes
 * fails with a detailed AudioException. Tone and Encode also build the input files and microphone
 * data for the other test classes.
 */
using System;
using System.IO;
using System.Linq;
using Renvaren.Audio;
using Xunit;

namespace Renvaren.Audio.Tests
{
    public class CodecTests
    {
        /// <summary>
        /// A 440 Hz tone, 16-bit mono at 8000 Hz.
        /// </summary>
        internal static byte[] Tone(int millis)
        {
            // Two bytes per 16-bit sample at 8000 samples per second, so Tone(400) gives 3200
            // samples, or 6400 bytes.
            byte[] pcm = new byte[8000 * millis / 1000 * 2];
            for (int i = 0; i < pcm.Length / 2; i++)
            {
                // With amplitude 8000 the RMS is about 8000/√2 ≈ 5657, the value other tests
                // bracket; each sample is stored little-endian, low byte first.
                short sample = (short)(8000 * Math.Sin(2 * Math.PI * 440 * i / 8000.0));
                pcm[2 * i] = (byte)sample;
                pcm[2 * i + 1] = (byte)(sample >> 8);
            }
            return pcm;
        }

        internal static byte[] Encode(Codec codec, byte[] pcm)
        {
            MemoryStream stream = new MemoryStream();
            using (AudioEncoder encoder = AudioManager.GetEncoder(codec))
            {
                encoder.Open(stream, 16, 1, 8000, 5);
                // Feeds the encoder in 1000-byte frames, so 6400 bytes become six full frames and
                // a last one of 400.
                for (int offset = 0; offset < pcm.Length; offset += 1000)
                    encoder.EncodeFrame(pcm, offset, Math.Min(1000, pcm.Length - offset));
                encoder.FinalizeEncoding();
            }
            // ToArray still works if disposing the encoder closed the MemoryStream.
            return stream.ToArray();
        }

        [Theory]
        [InlineData(".wav")]
        [InlineData(".raf")]
        [InlineData(".spx")]
        [InlineData(".ogg")]
        [InlineData(".mp3")]
        public void ToneGoesThroughEncoderAndDecoder(string extension)
        {
            byte[] encoded = Encode(AudioManager.GetCodec(extension), Tone(400));

            using (AudioDecoder decoder = AudioManager.GetDecoder("tone" + extension))
            {
                decoder.Open(new MemoryStream(encoded));
                // The tone is 400 ms, and the range allows 20 ms below and 60 ms above.
                Assert.InRange(decoder.Properties.TotalTime, 380, 460);
            }
        }

        [Fact]
        public void WavKeepsTheSamples()
        {
            byte[] pcm = Tone(300);
            byte[] wav = Encode(AudioManager.Codec_Wav, pcm);

            Assert.Equal("RIFF", System.Text.Encoding.ASCII.GetString(wav, 0, 4));
            // The 4800 bytes of PCM must be the last bytes of the file, so the data chunk ends it.
            Assert.Equal(pcm, wav.Skip(wav.Length - pcm.Length).ToArray());
        }

        [Fact]
        public void GarbageGivesAudioExceptionWithDetail()
        {
            byte[] garbage = new byte[2000];
            // The fixed seed keeps the garbage bytes the same on each run.
            new Random(1).NextBytes(garbage);
            using (AudioDecoder decoder = new AudioDecoderWav())
            {
                AudioException e = Assert.Throws<AudioException>(() => decoder.Open(new MemoryStream(garbage)));
                Assert.StartsWith("OpenAudioDecoder: WAV decoder: ", e.Message);
            }
            // the details went with that exception
            using (AudioDecoder decoder = new AudioDecoderRaf())
            {
                AudioException e = Assert.Throws<AudioException>(() => decoder.Open(new MemoryStream(garbage)));
                Assert.Equal("OpenAudioDecoder: RAF decoder: the data is not RAF", e.Message);
            }
        }
    }
}
