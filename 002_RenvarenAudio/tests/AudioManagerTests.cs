/*
 * Checks codec lookup in AudioManager: GetCodec matches part of an extension regardless of case,
 * and an unknown extension or a null codec makes GetDecoder and GetEncoder throw
 * NotSupportedException.
 */
using System;
using Renvaren.Audio;
using Xunit;

namespace Renvaren.Audio.Tests
{
    public class AudioManagerTests
    {
        [Fact]
        public void GetCodecFindsFirstExtensionContainingTextIgnoringCase()
        {
            Assert.Same(AudioManager.Codec_MP3, AudioManager.GetCodec("MP"));
            // Several extensions contain "a" (.wav, .raf), and the test expects the Wav codec to
            // be the match.
            Assert.Same(AudioManager.Codec_Wav, AudioManager.GetCodec("a"));
            Assert.Null(AudioManager.GetCodec("flac"));
        }

        [Fact]
        public void UnknownExtensionIsNotSupported()
        {
            Assert.Throws<NotSupportedException>(() => AudioManager.GetDecoder("memo.flac"));
            Assert.Throws<NotSupportedException>(() => AudioManager.GetEncoder("memo.flac"));
            Assert.Throws<NotSupportedException>(() => AudioManager.GetEncoder((Codec)null));
        }
    }
}
