using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using System.Windows.Forms;

namespace Renvaren.Audio.Tests
{
    /// <summary>
    /// Test helpers: the speaker and microphone files of the native stand-in, and a message pump.
    /// </summary>
    internal static class Device
    {
        internal static string TempFile(string extension)
        {
            return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + extension);
        }

        /// <summary>
        /// Points the speaker at a new file and returns its name.
        /// </summary>
        internal static string NewSpeaker()
        {
            string speaker = TempFile(".wav");
            Environment.SetEnvironmentVariable("RENVAREN_AUDIO_OUT", speaker);
            return speaker;
        }

        /// <summary>
        /// Makes a WAV file of the tone and gives it to the microphone.
        /// </summary>
        internal static string NewMicrophone(int millis)
        {
            string mic = TempFile(".wav");
            File.WriteAllBytes(mic, CodecTests.Encode(AudioManager.Codec_Wav, CodecTests.Tone(millis)));
            Environment.SetEnvironmentVariable("RENVAREN_AUDIO_IN", mic);
            return mic;
        }

        /// <summary>
        /// The 16-bit samples of a WAV file's data.
        /// </summary>
        internal static short[] Samples(string wav)
        {
            byte[] data = File.ReadAllBytes(wav);
            int offset = 12;
            while (System.Text.Encoding.ASCII.GetString(data, offset, 4) != "data")
                offset += 8 + BitConverter.ToInt32(data, offset + 4);
            short[] samples = new short[(data.Length - offset - 8) / 2];
            Buffer.BlockCopy(data, offset + 8, samples, 0, samples.Length * 2);
            return samples;
        }

        internal static double Rms(short[] samples)
        {
            double sum = 0;
            foreach (short s in samples)
                sum += (double)s * s;
            return samples.Length == 0 ? 0 : Math.Sqrt(sum / samples.Length);
        }

        /// <summary>
        /// Pumps messages until the condition holds or five seconds pass.
        /// </summary>
        internal static bool WaitFor(Func<bool> condition)
        {
            Stopwatch sw = Stopwatch.StartNew();
            while (!condition())
            {
                if (sw.ElapsedMilliseconds > 5000)
                    return false;
                Application.DoEvents();
                Thread.Sleep(10);
            }
            return true;
        }

        internal static void Pump(int millis)
        {
            Stopwatch sw = Stopwatch.StartNew();
            WaitFor(() => sw.ElapsedMilliseconds >= millis);
        }
    }
}
