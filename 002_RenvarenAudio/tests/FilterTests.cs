/*
 * Plays or records a tone with filters attached and measures the result. GainFilter must scale
 * what reaches the speaker or the file, custom filters must get Init and Apply in the order they
 * were added, and a filter may belong to only one collection at a time. PlayTone writes a 300 ms
 * WAV, points the speaker at a new file, plays until Stopped and returns the 16-bit samples
 * written there.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Renvaren.Audio;
using Xunit;

namespace Renvaren.Audio.Tests
{
    [Collection("device")]
    public class FilterTests
    {
        /// <summary>
        /// Notes its calls and halves every buffer.
        /// </summary>
        private class HalvingFilter : CustomFilter
        {
            private List<string> m_calls;
            private string m_name;

            public HalvingFilter(string name, List<string> calls)
            {
                m_name = name;
                m_calls = calls;
            }

            public override bool Init(AudioFilterProperties prop)
            {
                m_calls.Add(m_name + " init " + prop.SampleRate + " " + prop.BitsPerSample + " " + prop.Channels);
                return true;
            }

            public override bool Apply(byte[] buffer, ref int bytesRecorded)
            {
                // Only the first six calls are logged, enough for two rounds of both filters, so
                // the list stays short and the expected sequence stays fixed.
                if (m_calls.Count < 6)
                    m_calls.Add(m_name + " apply " + bytesRecorded);
                for (int i = 0; i < bytesRecorded / 2; i++)
                {
                    // Halves each little-endian 16-bit sample in place, truncating toward zero:
                    // 8000 becomes 4000 and -3 becomes -1. bytesRecorded is left as it is.
                    short s = (short)(BitConverter.ToInt16(buffer, 2 * i) / 2);
                    buffer[2 * i] = (byte)s;
                    buffer[2 * i + 1] = (byte)(s >> 8);
                }
                return true;
            }
        }

        private static short[] PlayTone(Action<AudioFilterCollection> addFilters)
        {
            string wav = Device.TempFile(".wav");
            File.WriteAllBytes(wav, CodecTests.Encode(AudioManager.Codec_Wav, CodecTests.Tone(300)));
            string speaker = Device.NewSpeaker();
            using (AudioPlayer player = new AudioPlayer())
            {
                addFilters(player.Filters);
                player.Open(wav);
                player.Play();
                // WaitFor pumps messages and returns false after five seconds, which fails the
                // test if playback never stops.
                Assert.True(Device.WaitFor(() => player.State == AudioState.Stopped));
            }
            return Device.Samples(speaker);
        }

        [Fact]
        public void GainLevelChangesWhatIsPlayed()
        {
            GainFilter gain = new GainFilter();
            gain.Level = 25;
            double rms = Device.Rms(PlayTone(filters => filters.Add(gain)));
            // The range brackets half of the tone's RMS: 5657/2 ≈ 2828.
            Assert.InRange(rms, 2750, 2900);
        }

        [Fact]
        public void CustomFiltersRunInTheOrderAdded()
        {
            List<string> calls = new List<string>();
            double rms;
            using (HalvingFilter first = new HalvingFilter("first", calls), second = new HalvingFilter("second", calls))
            {
                rms = Device.Rms(PlayTone(filters => { filters.Add(first); filters.Add(second); }));
            }

            // Two halvings give 5657/4 ≈ 1414.
            Assert.InRange(rms, 1375, 1450);
            // 1600 bytes is 100 ms of 16-bit mono at 8000 Hz, so the 4800-byte tone takes three
            // buffers; each filter's init comes just before its first apply.
            Assert.Equal(new[] { "first init 8000 16 1", "first apply 1600", "second init 8000 16 1", "second apply 1600", "first apply 1600", "second apply 1600" }, calls.ToArray());
        }

        [Fact]
        public void FilterInACollectionIsRefusedByAnother()
        {
            GainFilter gain = new GainFilter();
            AudioPlayer player = new AudioPlayer();
            AudioRecorder recorder = new AudioRecorder();
            player.Filters.Add(gain);
            Assert.Same(player.Filters, gain.Parent);
            // Both Add and Insert refuse a filter whose Parent is another collection, and the
            // refusal leaves Parent as it was.
            Assert.Throws<ArgumentException>(() => recorder.Filters.Add(gain));
            Assert.Throws<ArgumentException>(() => recorder.Filters.Insert(0, gain));
            Assert.Same(player.Filters, gain.Parent);
            // Remove clears the tie, after which the recorder's collection accepts the filter.
            player.Filters.Remove(gain);
            recorder.Filters.Add(gain);
            Assert.Same(recorder.Filters, gain.Parent);
        }

        [Fact]
        public void GainFilterWorksOnRecording()
        {
            Device.NewMicrophone(1000);
            GainFilter gain = new GainFilter();
            gain.Level = 0;
            string wav = Device.TempFile(".wav");
            using (AudioRecorder recorder = new AudioRecorder())
            {
                recorder.Filters.Add(gain);
                recorder.Open(wav);
                recorder.Record();
                Device.Pump(500);
            }
            short[] recorded = Device.Samples(wav);
            // At least 3200 samples must come from the 500 ms of recording, and the test expects
            // level 0 to make every one of them exactly zero.
            Assert.True(recorded.Length >= 3200);
            Assert.Equal(0, Device.Rms(recorded));
        }
    }
}
