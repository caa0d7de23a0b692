using System;
using Renvaren.Audio.Imports;
using System.IO;
using System.Runtime.InteropServices;

namespace Renvaren.Audio.Internal
{
    /// <summary>
    /// contains a managed <see cref="System.IO.Stream"/> in order to allow native code to use it
    /// </summary>
    internal class NativeStream : IDisposable
    {
        /// <summary>
        /// Origin codes the native side passes to Seek.
        /// </summary>
        private const int FILE_BEGIN = 0;
        private const int FILE_CURRENT = 1;
        private const int FILE_END = 2;

        /// <summary>
        /// indicates whether the current instance has been disposed
        /// </summary>
        bool m_bDisposed;

        //initialize/finalize item
        /// <summary>
        /// RIOStream pointer
        /// </summary>
        IntPtr m_pRIOStream = IntPtr.Zero;

        /// <summary>
        /// creates a new <see cref="NativeStream"/> using the specified stream
        /// </summary>
        /// <param name="stream">the managed stream to wrap</param>
        public NativeStream(Stream stream)
        {
            //keep the variable
            m_baseStream = stream;

            //create RIOStream
            RIOStream.RIOStream_Create(ref m_pRIOStream);

            //set all callbacks
            getHandleCallback = new GetHandleCallback(this.GetHandle);
            // The function pointer alone does not keep the delegate reachable. Each GCHandle holds
            // its delegate until Dispose, so native code never calls into a collected delegate.
            getHandleCallbackHandle = GCHandle.Alloc(getHandleCallback);
            RIOStream.RIOStream_SetGetHandle(m_pRIOStream, Marshal.GetFunctionPointerForDelegate(getHandleCallback));

            tellCallback = new TellCallback(this.Tell);
            tellCallbackHandle = GCHandle.Alloc(tellCallback);
            RIOStream.RIOStream_SetTell(m_pRIOStream, Marshal.GetFunctionPointerForDelegate(tellCallback));

            releaseCallback = new ReleaseCallback(this.Release);
            releaseCallbackHandle = GCHandle.Alloc(releaseCallback);
            RIOStream.RIOStream_SetRelease(m_pRIOStream, Marshal.GetFunctionPointerForDelegate(releaseCallback));

            getDataSizeCallback = new GetDataSizeCallback(this.GetDataSize);
            getDataSizeCallbackHandle = GCHandle.Alloc(getDataSizeCallback);
            RIOStream.RIOStream_SetGetDataSize(m_pRIOStream, Marshal.GetFunctionPointerForDelegate(getDataSizeCallback));

            setDataSizeCallback = new SetDataSizeCallback(this.SetDataSize);
            setDataSizeCallbackHandle = GCHandle.Alloc(setDataSizeCallback);
            RIOStream.RIOStream_SetSetDataSize(m_pRIOStream, Marshal.GetFunctionPointerForDelegate(setDataSizeCallback));

            read2Callback = new Read2Callback(this.Read);
            read2CallbackHandle = GCHandle.Alloc(read2Callback);
            RIOStream.RIOStream_SetRead2(m_pRIOStream, Marshal.GetFunctionPointerForDelegate(read2Callback));

            writeCallback = new WriteCallback(this.Write);
            writeCallbackHandle = GCHandle.Alloc(writeCallback);
            RIOStream.RIOStream_SetWrite(m_pRIOStream, Marshal.GetFunctionPointerForDelegate(writeCallback));

            isEOFCallback = new IsEOFCallback(this.IsEOF);
            isEOFCallbackHandle = GCHandle.Alloc(isEOFCallback);
            RIOStream.RIOStream_SetIsEOF(m_pRIOStream, Marshal.GetFunctionPointerForDelegate(isEOFCallback));

            seekCallback = new SeekCallback(this.Seek);
            seekCallbackHandle = GCHandle.Alloc(seekCallback);
            RIOStream.RIOStream_SetSeek(m_pRIOStream, Marshal.GetFunctionPointerForDelegate(seekCallback));

        }

        /// <summary>
        /// finalizes the current instance of the <see cref="NativeStream"/> class
        /// </summary>
        ~NativeStream()
        {
            // Dispose(bool) does not look at the flag, so a finalizer run also releases the native
            // stream and frees every handle.
            Dispose(false);
        }

        /// <summary>
        /// releases all resources held by the current instance
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            // The m_bDisposed guard already makes a second call a no-op. Suppressing finalization
            // also skips the finalizer's work.
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// releases the resources held by the current instance 
        /// </summary>
        /// <param name="disposing">if set to <c>true</c>, dispose the managed resources as well</param>
        private void Dispose(bool disposing)
        {
            //just once
            if (m_bDisposed)
                return;

            //unititialize native items
            if (m_pRIOStream != IntPtr.Zero)
                RIOStream.RIOStream_Release(m_pRIOStream);
            // Cleared so IOStream returns Zero once the native object is gone.
            m_pRIOStream = IntPtr.Zero;

            //free callbacks
            //delete callbacks from object
            getHandleCallbackHandle.Free();
            // The handles are freed only after the native stream is released, so any callback made
            // while releasing still reaches a live delegate.
            tellCallbackHandle.Free();
            releaseCallbackHandle.Free();
            getDataSizeCallbackHandle.Free();
            setDataSizeCallbackHandle.Free();
            read2CallbackHandle.Free();
            writeCallbackHandle.Free();
            isEOFCallbackHandle.Free();
            seekCallbackHandle.Free();

            //mark as disposed
            m_bDisposed = true;
        }

        /// <summary>
        /// gets the managed stream wrapped by the current instance
        /// </summary>
        public Stream BaseStream
        {
            // This is null once the native side has invoked the Release callback.
            get { return m_baseStream; }
        }

        /// <summary>
        /// gets the native pointer to the native RIOStream structure encapsulated within the current instance
        /// </summary>
        public IntPtr IOStream
        {
            // This is IntPtr.Zero after Dispose or after the Release callback. Native calls must
            // not receive it then.
            get { return m_pRIOStream; }
        }

        #region callbacks
        private Stream m_baseStream; //managed stream
        private GetHandleCallback getHandleCallback;
        private TellCallback tellCallback;
        private ReleaseCallback releaseCallback;
        private GetDataSizeCallback getDataSizeCallback;
        private SetDataSizeCallback setDataSizeCallback;
        private Read2Callback read2Callback;
        private WriteCallback writeCallback;
        private IsEOFCallback isEOFCallback;
        private SeekCallback seekCallback;

        private GCHandle getHandleCallbackHandle;
        private GCHandle tellCallbackHandle;
        private GCHandle releaseCallbackHandle;
        private GCHandle getDataSizeCallbackHandle;
        private GCHandle setDataSizeCallbackHandle;
        private GCHandle read2CallbackHandle;
        private GCHandle writeCallbackHandle;
        private GCHandle isEOFCallbackHandle;
        private GCHandle seekCallbackHandle;
        /// <summary>
        /// These signatures define how native code calls back in. Changing a parameter or return
        /// type breaks the marshalling of every call through that pointer.
        /// </summary>
        private delegate IntPtr GetHandleCallback();
        private delegate int TellCallback();
        private delegate void ReleaseCallback();
        private delegate int GetDataSizeCallback();
        private delegate void SetDataSizeCallback(int size);
        private delegate int Read2Callback(IntPtr lpBuffer, int iSize);
        private delegate int WriteCallback(IntPtr lpBuffer, int iSize);
        private delegate int IsEOFCallback();
        private delegate int SeekCallback(int offset, int origin);

        /// <summary>
        /// Returns the native stream pointer, not the managed stream.
        /// </summary>
        public IntPtr GetHandle()
        {
            return IOStream;
        }

        public int Tell()
        {
            // Position is a long and is narrowed to int here. The native side only sees offsets up
            // to int.MaxValue (2,147,483,647).
            return (int)m_baseStream.Position;
        }

        public void Release()
        {
            // The wrapped stream is dropped, not disposed; the caller still owns it. Clearing
            // m_pRIOStream makes Dispose skip RIOStream_Release. Any later callback that touches
            // m_baseStream throws NullReferenceException.
            m_baseStream = null;
            m_pRIOStream = IntPtr.Zero;
        }

        public int GetDataSize()
        {
            // Narrowed to int like Tell. Length throws NotSupportedException on a stream that
            // cannot seek.
            return (int)m_baseStream.Length;
        }

        public void SetDataSize(int size)
        {
            // Stream.SetLength throws NotSupportedException unless the stream supports both
            // seeking and writing.
            m_baseStream.SetLength(size);
        }

        public int Read(IntPtr lpBuffer, int iSize)
        {
            // A new managed buffer of iSize bytes is allocated on every call, because the native
            // buffer cannot be handed to Stream.Read directly.
            byte[] buffer = new byte[iSize];
            int retval = m_baseStream.Read(buffer, 0, iSize);

            //copy to return buffer
            Marshal.Copy(buffer, 0, lpBuffer, retval);
            buffer = null;

            return retval;
        }

        public int Write(IntPtr lpBuffer, int iSize)
        {
            byte[] buffer = new byte[iSize];
            // Native data is copied into managed memory before Stream.Write can see it.
            Marshal.Copy(lpBuffer, buffer, 0, iSize);

            m_baseStream.Write(buffer, 0, iSize);
            // Stream.Write either writes every byte or throws, so the full size is reported.
            return iSize;
        }

        public int Seek(int offset, int origin)
        {
            // A non-seekable stream reports -1 instead of throwing into native code.
            if (!BaseStream.CanSeek)
                return -1;
            switch (origin)
            {
                case FILE_BEGIN:
                // Any origin other than FILE_CURRENT or FILE_END is treated as the start of the
                // stream. The new position is returned narrowed to int.
                default:
                    {
                        return (int)m_baseStream.Seek(offset, SeekOrigin.Begin);
                    }

                case FILE_CURRENT:
                    {
                        return (int)m_baseStream.Seek(offset, SeekOrigin.Current);
                    }

                case FILE_END:
                    {
                        return (int)m_baseStream.Seek(offset, SeekOrigin.End);
                    }
            }
        }

        public int IsEOF()
        {
            // C-style boolean: 1 once Position reaches or passes Length, else 0. The stream must
            // support seeking, since Length needs it.
            if (m_baseStream.Position < m_baseStream.Length)
                return 0;
            else
                return 1;
        }
        #endregion
    }
}
