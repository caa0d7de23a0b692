/*
 * Registers a CustomEncoder subclass as a codec and checks that AudioRecorder, which picks the
 * encoder by the file's extension, drives it. Open must get the record parameters, frames must
 * arrive as raw microphone PCM, and FinalizeEncoding must run once. The class is in the shared
 * "device" collection because the tests set process-wide environment variables for the microphone
 * and speaker files, and xUnit does not run tests of one collection in parallel.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Renvaren.Audio;
using Xunit;

namespace Renvaren.Audio.Tests
{
    [Collection("device")]
    public class CustomEncoderTests
    {
        /// <summary>
        /// Writes the frames as they come, then "END"; takes 16-bit mono at 8000 Hz.
        /// </summary>
        public class RawEncoder : CustomEncoder
        {
            /// <summary>
            /// Public so the test can check the order of Open and FinalizeEncoding after the
            /// recorder is gone; EncodeFrame is not logged.
            /// </summary>
            public List<string> Calls = new List<string>();
            private Stream m_stream;

            public override void Open(Stream stream, int bitsPerSample, byte channels, int samplesPerSec, byte quality)
            {
                m_stream = stream;
                Calls.Add("open " + bitsPerSample + " " + channels + " " + samplesPerSec + " " + quality);
            }

            public override void EncodeFrame(byte[] buffer, int offset, int count)
            {
                m_stream.Write(buffer, offset, count);
            }

            public override void FinalizeEncoding()
            {
                m_stream.Write(new byte[] { (byte)'E', (byte)'N', (byte)'D' }, 0, 3);
                Calls.Add("finalize");
            }

            public override AudioEncoderProperties Properties
            {
                get { return new AudioEncoderProperties(16, 1, 8000, 0); }
            }

            public override bool FormatSupported(int bitsPerSample, byte channels, int samplesPerSec)
            {
                return bitsPerSample == 16;
            }

            public override byte QualityCount
            {
                get { return 1; }
            }
        }

        [Fact]
        public void RecorderWritesThroughARegisteredCustomEncoder()
        {
            Codec raw = new Codec("Raw test format", ".rawtest", typeof(RawEncoder), null);
            // Added before Open so the ".rawtest" file name resolves to RawEncoder, which the cast
            // below relies on.
            AudioManager.Codecs.Add(raw);
            Device.NewMicrophone(2000);
            string file = Device.TempFile(".rawtest");
            RawEncoder encoder;
            using (AudioRecorder recorder = new AudioRecorder())
            {
                recorder.SetRecordParameters(16, 1, 8000, 4);
                recorder.Open(file);
                encoder = (RawEncoder)recorder.Encoder;
                recorder.Record();
                Device.Pump(600);
            }
            AudioManager.Codecs.Remove(raw);
            // the recorder disposed the encoder; disposing it again is harmless
            encoder.Dispose();

            Assert.Equal(new[] { "open 16 1 8000 4", "finalize" }, encoder.Calls.ToArray());
            byte[] written = File.ReadAllBytes(file);
            Assert.Equal("END", System.Text.Encoding.ASCII.GetString(written, written.Length - 3, 3));
            byte[] tone = CodecTests.Tone(2000);
            // 8000 to 12800 bytes is 4000 to 6400 samples, or 500 to 800 ms at 8000 Hz, which
            // brackets the 600 ms pumped.
            Assert.InRange(written.Length - 3, 8000, 12800);
            // The written bytes must equal the start of the microphone's 2000 ms tone, byte for
            // byte.
            Assert.Equal(tone.Take(written.Length - 3), written.Take(written.Length - 3));
        }
    }
}
