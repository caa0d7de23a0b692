/*
 * Declares the platform-invoke entry points of the native audio libraries, grouped into static
 * classes by native object: stream, decoder, encoder, player, recorder, custom codecs, filters and
 * error reporting. Each native object is created through a Create function that writes its pointer
 * into a ref IntPtr. That pointer is then passed as the first argument to the other calls for that
 * object and handed back to a Release function when done. NativeStream builds a RIOStream,
 * registers managed callbacks on it, and passes its pointer wherever a pStream argument is
 * expected. No entry point sets a CharSet or marshalling attribute, so bool uses the 4-byte Win32
 * BOOL and string goes as an ANSI string.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;
using Renvaren.Audio.Internal;

namespace Renvaren.Audio.Imports
{
    #region Classes
    /// <summary>
    /// Builds a native stream whose operations are carried out by managed callbacks. NativeStream
    /// creates it, registers its callbacks, and releases it in Dispose.
    /// </summary>
    internal class RIOStream
    {
        /// <summary>
        /// Writes the new stream pointer into pStream. It stays zero if the native side does not
        /// set it.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool RIOStream_Create(ref IntPtr pStream);

        /// <summary>
        /// NativeStream calls this only while its stored pointer is non-zero, then clears that
        /// pointer so a second Dispose does not release it again.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool RIOStream_Release(IntPtr pStream);

        /// <summary>
        /// Each Set function stores a raw function pointer. The native side keeps no reference to
        /// the delegate behind it, so the delegate must stay alive until the stream is released;
        /// NativeStream holds a GCHandle for this.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool RIOStream_SetGetHandle(IntPtr pStream, IntPtr pFunc);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool RIOStream_SetTell(IntPtr pStream, IntPtr pFunc);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool RIOStream_SetRelease(IntPtr pStream, IntPtr pFunc);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool RIOStream_SetGetDataSize(IntPtr pStream, IntPtr pFunc);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool RIOStream_SetSetDataSize(IntPtr pStream, IntPtr pFunc);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool RIOStream_SetRead1(IntPtr pStream, IntPtr pFunc);

        /// <summary>
        /// NativeStream registers a read function here that takes a native buffer and a byte count
        /// and returns the bytes actually read. That count can be below the requested size near the
        /// end of the stream.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool RIOStream_SetRead2(IntPtr pStream, IntPtr pFunc);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool RIOStream_SetWrite(IntPtr pStream, IntPtr pFunc);

        /// <summary>
        /// The registered seek function receives origin 0, 1 or 2 for begin, current and end,
        /// matching the constants in NativeStream.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool RIOStream_SetSeek(IntPtr pStream, IntPtr pFunc);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool RIOStream_SetIsEOF(IntPtr pStream, IntPtr pFunc);
    }

    /// <summary>
    /// Calls through an existing native stream pointer, so a stream backed by NativeStream ends up
    /// in its managed callbacks.
    /// </summary>
    internal class IOStream
    {
        /// <summary>
        /// iSize must not exceed lpBuffer.Length, because the native side is given only the array
        /// and the count.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern int IOStream_Read(IntPtr pStream, byte[] lpBuffer, int iSize);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern int IOStream_Write(IntPtr pStream, byte[] lpBuffer, int iSize);

        /// <summary>
        /// origin uses the same 0, 1 and 2 codes that NativeStream.Seek understands.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern int IOStream_Seek(IntPtr pStream, int offset, int origin);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern int IOStream_Tell(IntPtr pStream);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern int IOStream_GetDataSize(IntPtr pStream);
    }

    /// <summary>
    /// AudioDecoderWav and AudioDecoderSpx call their Create function with a zeroed pointer and
    /// store the result in IAudioDecoder without checking the bool result.
    /// </summary>
    internal class AudioDecoder
    {
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool CreateWAVDecoder(ref IntPtr pDecoder);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool CreateSPXDecoder(ref IntPtr pDecoder);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool CreateRAFDecoder(ref IntPtr pDecoder);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool CreateOGGDecoder(ref IntPtr pDecoder);

        /// <summary>
        /// Lives in a separate library from the other decoders. If that library cannot be loaded,
        /// the first call throws DllNotFoundException instead of returning false.
        /// </summary>
        [DllImport("Renvaren.Audio.MP3.Native.dll")]
        internal static extern bool CreateMP3Decoder(ref IntPtr pDecoder);

        /// <summary>
        /// pProp is passed by reference, so the native side can both read the requested settings
        /// and write values back into the structure.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioDecoder_Open(IntPtr pDecoder, IntPtr pStream, ref AudioDecoderProp pProp);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioDecoder_DecodeFrame(IntPtr pDecoder, ref WaveHeader pHdr);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern int IAudioDecoder_SendMessage(IntPtr pDecoder, int uMsg, int wParam, int lParam);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern int IAudioDecoder_GetPosition(IntPtr pDecoder, bool Time);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern int IAudioDecoder_SetPosition(IntPtr pDecoder, int uPos, bool Time);

        /// <summary>
        /// Returns a pointer to the properties instead of a structure, so the caller must marshal
        /// the data from that pointer itself.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern void IAudioDecoder_GetProperties(IntPtr pDecoder, ref IntPtr pProp);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioDecoder_Release(IntPtr pDecoder);
    }

    /// <summary>
    /// Unlike the decoder, the Ogg encoder comes from its own library and the MP3 encoder from the
    /// MP3 library. A missing library surfaces only when its Create function is first called.
    /// </summary>
    internal class AudioEncoder
    {
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool CreateWAVEncoder(ref IntPtr pEncoder);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool CreateRAFEncoder(ref IntPtr pEncoder);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool CreateSPXEncoder(ref IntPtr pEncoder);

        [DllImport("Renvaren.Audio.Ogg.Native.dll")]
        internal static extern bool CreateOGGEncoder(ref IntPtr pEncoder);

        [DllImport("Renvaren.Audio.MP3.Native.dll")]
        internal static extern bool CreateMP3Encoder(ref IntPtr pEncoder);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioEncoder_Open(IntPtr pEncoder, IntPtr pStream, ref AudioEncoderProp pProp);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioEncoder_EncodeFrame(IntPtr pEncoder, ref WaveHeader pHdr);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern int IAudioEncoder_SendMessage(IntPtr pEncoder, int uMsg, int wParam, int lParam);

        /// <summary>
        /// Called after the last EncodeFrame so the encoder can complete its output on the stream.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioEncoder_FinalizeEncoding(IntPtr pEncoder);

        /// <summary>
        /// Together with Release this forms reference counting, so every AddRef must be matched by
        /// one more Release before the encoder is freed.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern int IAudioEncoder_AddRef(IntPtr pEncoder);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern uint IAudioEncoder_Release(IntPtr pEncoder);
    }

    internal class AudioPlayer
    {
        /// <summary>
        /// A delegate of this type passed to SetCallback is turned into a function pointer that is
        /// valid only while the delegate is reachable. The caller must keep a reference, or the GC
        /// may collect it while native code still calls it.
        /// </summary>
        internal delegate int AudioPlayerCallback(IntPtr pSender, int msg, int wParam, int lParam, int Param);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioPlayer_CreateAudioPlayer(ref IntPtr pPlayer);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioPlayer_Init(IntPtr pPlayer, bool Async);

        /// <summary>
        /// fileName is marshalled as an ANSI string because no CharSet is given.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioPlayer_Open(IntPtr pPlayer, string fileName, IntPtr pStream, IntPtr pDecoder);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioPlayer_Play(IntPtr pPlayer);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioPlayer_Pause(IntPtr pPlayer);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioPlayer_Stop(IntPtr pPlayer);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioPlayer_Forward(IntPtr pPlayer, bool Start);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioPlayer_Rewind(IntPtr pPlayer, bool Start);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern int IAudioPlayer_GetPosition(IntPtr pPlayer);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioPlayer_SetPosition(IntPtr pPlayer, int pos);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern int IAudioPlayer_GetState(IntPtr pPlayer, bool Async);

        /// <summary>
        /// The volume is an unsigned 16-bit value, so it ranges from 0 to 65535.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern void IAudioPlayer_SetVolume(IntPtr pPlayer, ushort vol);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioPlayer_SetCallback(IntPtr pPlayer, AudioPlayerCallback pCallback, int Param);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern int IAudioPlayer_Release(IntPtr pPlayer);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern void IAudioPlayer_SetFilter(IntPtr pPlayer, IntPtr pFilter);

        /// <summary>
        /// Takes no player pointer, so this length is a library-wide setting rather than one tied
        /// to a single player.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern int GetAudioPlayerBufferLength();

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern void SetAudioPlayerBufferLength(int length);
    }

    internal class AudioRecorder
    {
        internal delegate int AudioRecorderCallback(IntPtr pSender, int msg, int wParam, int lParam, int Param);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioRec_CreateAudioRec(ref IntPtr pRec);

        /// <summary>
        /// Takes the stream and encoder pointers that receive the recorded data, plus the open
        /// settings by reference.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioRec_Open(IntPtr pRec, ref SAudioRecOpen pOpen, IntPtr pStream, IntPtr pEncoder, bool Async);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioRec_Record(IntPtr pRec);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioRec_Pause(IntPtr pRec);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioRec_SetPosition(IntPtr pRec, uint pos);

        /// <summary>
        /// FileSize is unsigned 32-bit, so file sizes are limited to 4 GiB minus one.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioRec_PrepareFileSize(IntPtr pRec, UInt32 FileSize);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern uint IAudioRec_GetLength(IntPtr pRec);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern uint IAudioRec_GetFileSize(IntPtr pRec);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern int IAudioRec_GetState(IntPtr pRec, bool Async);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern short IAudioRec_GetUtilization(IntPtr pRec);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern int IAudioRec_Release(IntPtr pRec);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool IAudioRec_SetCallback(IntPtr pRec, AudioRecorderCallback pCallback, int Param);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern void IAudioRec_SetFilter(IntPtr pRec, IntPtr pFilter);

        /// <summary>
        /// Like the player buffer length, this takes no recorder pointer and applies library-wide.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern int GetAudioRecBufferLength();

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern void SetAudioRecBufferLength(int length);
    }

    internal class CustomDecoder
    {
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool CreateCustomDecoder(ref IntPtr pDecoder);

        /// <summary>
        /// Gives the native custom decoder a structure of pointers by reference, so every function
        /// it points to must stay valid for the decoder's lifetime.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern void CustomDecoder_SetPointers(IntPtr pDecoder, ref CCustomDecoderPointers pPointers);
    }

    internal class CustomEncoder
    {
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool CreateCustomEncoder(ref IntPtr pEncoder);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern void CustomEncoder_SetPointers(IntPtr pEncoder, ref CCustomEncoderPointers pPointers);
    }

    internal class AudioFilter
    {
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool CreateVolumeFilter(ref IntPtr pFilter);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool CreateGainFilter(ref IntPtr pFilter);

        /// <summary>
        /// pManagedFilter is given to native code as an opaque pointer alongside the new filter.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern bool CreateCustomFilter(ref IntPtr pFilter, IntPtr pManagedFilter);

        /// <summary>
        /// Both SendMessage overloads bind to the same native export. This one passes the addresses
        /// of wParam and lParam, so the native side can write results back into the caller's
        /// variables.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern int IAudioFilter_SendMessage(IntPtr pFilter, int uMsg, ref UInt32 wParam, ref UInt32 lParam);

        /// <summary>
        /// Passes wParam and lParam by value for messages that return nothing through them.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern int IAudioFilter_SendMessage(IntPtr pFilter, int uMsg, UInt32 wParam, UInt32 lParam);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern void IAudioFilter_GetSrc(IntPtr pFilter, ref IntPtr pSrc);

        /// <summary>
        /// Sets the source pointer of the filter. GetSrc reads it back through a ref IntPtr.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern void IAudioFilter_SetSrc(IntPtr pFilter, IntPtr pSrc);

        [DllImport("Renvaren.Audio.Native.dll")]
        internal static extern int IAudioFilter_Release(IntPtr pFilter);
    }

    internal class Error
    {
        /// <summary>
        /// Plain text held in a mutable static field, not returned by the native library.
        /// </summary>
        public static string MP3ExceptionMessage = "MP3 codec is missing. For more information contact Renvaren support.";
        #region misc
        /// <summary>
        /// The marshaller hands the native side a buffer sized by the StringBuilder capacity, so
        /// the caller must allocate enough capacity before the call or the details will not fit.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        public static extern void GetErrorDetails(System.Text.StringBuilder pDetails);

        /// <summary>
        /// Clears the stored error state, so a later GetErrorDetails reports only new errors.
        /// </summary>
        [DllImport("Renvaren.Audio.Native.dll")]
        public static extern void ResetErrors();
        #endregion
    }
    #endregion
}
