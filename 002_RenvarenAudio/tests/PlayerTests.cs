/*
 * Drives AudioPlayer through opening, playing to the end, pausing, seeking, forwarding, rewinding,
 * closing and reopening. Along the way it checks State, Position and the AsyncCompleted and
 * AsyncError events. Sound goes to the speaker file set by Device.NewSpeaker, so what was played
 * can be read back as samples and measured.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Renvaren.Audio;
using Xunit;

namespace Renvaren.Audio.Tests
{
    [Collection("device")]
    public class PlayerTests
    {
        [Fact]
        public void PlaysToTheSpeakerAndStopsAtTheEnd()
        {
            string wav = Device.TempFile(".wav");
            File.WriteAllBytes(wav, CodecTests.Encode(AudioManager.Codec_Wav, CodecTests.Tone(500)));
            string speaker = Device.NewSpeaker();
            List<AudioState> events = new List<AudioState>();
            using (AudioPlayer player = new AudioPlayer())
            {
                // Attached before Open so that the Opened event is captured too.
                player.AsyncCompleted += (s, e) => events.Add(e.State);
                player.Open(wav);
                Assert.Equal(500, player.Properties.TotalTime);
                player.Play();
                // State changes as soon as Play returns, while the Stopped event arrives later and
                // is waited for with message pumping.
                Assert.Equal(AudioState.Playing, player.State);
                Assert.True(Device.WaitFor(() => events.Contains(AudioState.Stopped)));
                Assert.Equal(AudioState.Stopped, player.State);
                Assert.Equal(new[] { AudioState.Opened, AudioState.Playing, AudioState.Stopped }, events.ToArray());
            }
            short[] heard = Device.Samples(speaker);
            // 500 ms at 8000 Hz is 4000 samples, and the RMS range brackets the tone's 5657, so
            // playback leaves the level unchanged.
            Assert.Equal(4000, heard.Length);
            Assert.InRange(Device.Rms(heard), 5500, 5800);
        }

        [Fact]
        public void PausesMovesAndReopensOnAStream()
        {
            byte[] raf = CodecTests.Encode(AudioManager.Codec_Raf, CodecTests.Tone(3000));
            AudioPlayer player = new AudioPlayer();
            player.Open(new MemoryStream(raf), AudioManager.Codec_Raf);
            player.Volume = 0x8000;
            player.Play();
            Device.Pump(300);
            player.Pause();
            Assert.Equal(AudioState.Paused, player.State);
            int paused = player.Position;
            // Read as bytes of 16-bit mono at 8000 Hz (16000 per second), 3200 to 8000 is 200 to
            // 500 ms, around the 300 ms pumped.
            Assert.InRange(paused, 3200, 8000);
            Device.Pump(200);
            // Position must not advance while paused.
            Assert.Equal(paused, player.Position);
            player.Position = 16000;
            Assert.Equal(16000, player.Position);
            player.Play();
            player.Forward(true);
            Assert.Equal(AudioState.Forwarding, player.State);
            Device.Pump(300);
            player.Forward(false);
            Assert.Equal(AudioState.Playing, player.State);
            // 6400 past the 16000 that was set is 400 ms at that rate, more than the 300 ms
            // pumped, so forwarding must move faster than playback.
            Assert.True(player.Position > 16000 + 6400);
            player.Rewind(true);
            Assert.Equal(AudioState.Rewinding, player.State);
            // Rewinding must reach position 0 within WaitFor's five seconds.
            Assert.True(Device.WaitFor(() => player.Position == 0));
            player.Rewind(false);
            player.Stop();
            Assert.Equal(AudioState.Stopped, player.State);
            Assert.Equal(0, player.Position);
            player.Close();
            Assert.Equal(AudioState.Closed, player.State);

            player.Open(new MemoryStream(raf), AudioManager.Codec_Raf);
            // The Volume set before Close carries over to the reopened stream, and TotalTime
            // reflects the 3000 ms tone.
            Assert.Equal(0x8000, player.Volume);
            Assert.Equal(3000, player.Properties.TotalTime);
            player.Close();
        }

        [Fact]
        public void FailingCommandThrowsAndRaisesAsyncError()
        {
            string wav = Device.TempFile(".wav");
            File.WriteAllBytes(wav, CodecTests.Encode(AudioManager.Codec_Wav, CodecTests.Tone(200)));
            AsyncErrorEventArgs error = null;
            using (AudioPlayer player = new AudioPlayer())
            {
                player.AsyncError += (s, e) => error = e;
                player.Open(wav);
                // Forward right after Open, with no Play, is expected to fail in both ways: it
                // throws at once, and AsyncError later reports the Forwarding state.
                Assert.Throws<AudioException>(() => player.Forward(true));
                Assert.True(Device.WaitFor(() => error != null));
                Assert.Equal(AudioState.Forwarding, error.State);
                Assert.IsType<AudioException>(error.Exception);
            }
        }

        [Fact]
        public void MissingFileGivesAudioExceptionWithDetail()
        {
            using (AudioPlayer player = new AudioPlayer())
            {
                // TempFile makes a new random name, so the file does not exist.
                AudioException e = Assert.Throws<AudioException>(() => player.Open(Device.TempFile(".wav")));
                Assert.StartsWith("OpenAudioPlayer: cannot open file '", e.Message);
            }
        }
    }
}
