/*
 * Records the microphone tone set by Device.NewMicrophone into files and a stream, then checks the
 * result by decoding it or playing it back. Pausing must leave time out of the file, reopening
 * with true must add to it, and a recorder that is dropped undisposed must stop writing once
 * finalized. Duration reads the length in milliseconds, using the decoder chosen by the file's
 * extension.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using Renvaren.Audio;
using Xunit;

namespace Renvaren.Audio.Tests
{
    [Collection("device")]
    public class RecorderTests
    {
        [Fact]
        public void RecordsPausesAndResumesFromTheMicrophone()
        {
            Device.NewMicrophone(3000);
            string ogg = Device.TempFile(".ogg");
            List<AudioState> events = new List<AudioState>();
            using (AudioRecorder recorder = new AudioRecorder())
            {
                recorder.AsyncCompleted += (s, e) => events.Add(e.State);
                recorder.SetRecordParameters(16, 1, 8000, 3);
                recorder.Open(ogg);
                recorder.Record();
                Assert.Equal(AudioState.Recording, recorder.State);
                Device.Pump(1300);
                Assert.InRange(recorder.Utilization, 0, 100);
                recorder.Pause();
                Assert.Equal(AudioState.Paused, recorder.State);
                Assert.Equal(1, recorder.Length);
                Device.Pump(300);
                recorder.Record();
                Device.Pump(500);
                Assert.True(recorder.StreamSize > 0);
                // Events arrive asynchronously, so the test pumps messages until all four have
                // come.
                Assert.True(Device.WaitFor(() => events.Count >= 4));
                Assert.Equal(new[] { AudioState.Opened, AudioState.Recording, AudioState.Paused, AudioState.Recording }, events.ToArray());
            }
            int first = Duration(ogg);
            // 1300 ms plus 500 ms recorded is about 1800 ms; the 300 ms pause must not be in the
            // file.
            Assert.InRange(first, 1600, 2000);

            using (AudioRecorder recorder = new AudioRecorder())
            {
                recorder.Open(ogg, true);
                recorder.Record();
                Device.Pump(500);
            }
            // Opening with true keeps the earlier audio, so the duration grows by about the 500 ms
            // just recorded.
            Assert.InRange(Duration(ogg) - first, 300, 700);
        }

        [Fact]
        public void RecordsIntoAStreamThatThePlayerReadsBack()
        {
            Device.NewMicrophone(1000);
            string speaker = Device.NewSpeaker();
            MemoryStream stream = new MemoryStream();
            AudioRecorder recorder = new AudioRecorder();
            recorder.Open(stream, AudioManager.Codec_Wav);
            recorder.Record();
            Device.Pump(1300);
            // Close, not Dispose, ends the recording; the stream's bytes are then copied into a
            // new MemoryStream for the player.
            recorder.Close();
            Assert.Equal(AudioState.Closed, recorder.State);

            using (AudioPlayer player = new AudioPlayer())
            {
                player.Open(new MemoryStream(stream.ToArray()), AudioManager.Codec_Wav);
                player.Play();
                Assert.True(Device.WaitFor(() => player.State == AudioState.Stopped));
            }
            short[] heard = Device.Samples(speaker);
            // 9600 to 12000 samples is 1.2 to 1.5 s at 8000 Hz, around the 1.3 s recorded.
            Assert.InRange(heard.Length, 9600, 12000);
            // the tone for the microphone's second, then silence
            Assert.InRange(Device.Rms(new ArraySegment<short>(heard, 0, 8000).ToArray()), 5500, 5800);
            // An RMS of exactly 0 means every sample after the first 8000 is zero.
            Assert.Equal(0, Device.Rms(new ArraySegment<short>(heard, 8000, heard.Length - 8000).ToArray()));
        }

        [Fact]
        public void ARecorderDroppedWithoutDisposeIsReleased()
        {
            Device.NewMicrophone(1000);
            string wav = Device.TempFile(".wav");
            RecordAndDrop(wav);
            Device.Pump(200);
            // Runs several rounds, since finalizers that run may let further objects be collected
            // only on a later pass.
            for (int i = 0; i < 3; i++)
            {
                GC.Collect();
                GC.WaitForPendingFinalizers();
            }
            // released, so it records no more
            long length = new FileInfo(wav).Length;
            Device.Pump(500);
            Assert.Equal(length, new FileInfo(wav).Length);
        }

        /// <summary>
        /// NoInlining keeps the recorder a local of its own frame, so nothing in the test method
        /// holds it once this call returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void RecordAndDrop(string wav)
        {
            AudioRecorder recorder = new AudioRecorder();
            recorder.Open(wav);
            recorder.Record();
        }

        internal static int Duration(string file)
        {
            using (FileStream stream = File.OpenRead(file))
            using (AudioDecoder decoder = AudioManager.GetDecoder(file))
            {
                decoder.Open(stream);
                return decoder.Properties.TotalTime;
            }
        }
    }
}
