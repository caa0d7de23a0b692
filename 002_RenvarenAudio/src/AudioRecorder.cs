using System;
using System.Runtime.InteropServices;

using Renvaren.Audio.Internal;

using Renvaren.Audio.Imports;

using AudioRecorderAPI = Renvaren.Audio.Imports.AudioRecorder;

namespace Renvaren.Audio
{
	/// <summary>
	/// Owns one native recorder handle at a time, with the encoder, stream wrapper and message
	/// window used for it. Open throws while a handle exists; after Dispose or Close the same
	/// instance may be opened again.
	/// </summary>
	public class AudioRecorder : IDisposable
	{
		public AudioRecorder() : this(true) {}

		// Audio recorder state
		const int ARS_OPENED = 1;
		const int ARS_STOPPED = 0;
		const int ARS_RECORDING = 2;
		const int ARS_PAUSED = 6;
		/// <summary>
		/// Mask 14 keeps bits 2, 4 and 8. Paused is 6, so it includes the recording bit: a state
		/// word of 7 masks to 6 and reads as Paused, while 3 masks to 2 and reads as Recording.
		/// </summary>
		const int ARS_RECORD_MASK = 14;

		/// <summary>
		/// These codes arrive as WM_USER + code in messages posted by CallbackFnc; ThreadWorker
		/// maps them back to AudioState values.
		/// </summary>
		const int ARCM_OPEN = 1;
		const int ARCM_CLOSE = 2;
		const int ARCM_RECORD = 3;
		const int ARCM_PAUSE = 4;
		const int ARCM_PREPAREFILESIZE = 5;
		const int ARCM_SETPOSITION = 6;

		IntPtr m_pRecorder = IntPtr.Zero;

		AudioEncoder m_pEncoder = null;
		NativeStream m_pAudioStream = null;

		bool m_bDisposed = false;
		bool m_Async = true;


		AudioRecorder.ThreadWorker m_threadWorker = null;
		/// <summary>
		/// Capture format set by SetRecordParameters. It is copied to the native side only inside
		/// Open, so changes take effect at the next Open.
		/// </summary>
		AudioEncoderProp m_pOpen = new AudioEncoderProp();
		AudioFilterCollection m_filterCollection = new AudioFilterCollection();

		AudioRecorderAPI.AudioRecorderCallback m_callbackFnc = null;
		GCHandle m_callbackFncHandle;


		public AudioRecorder(bool Async) : base()
		{
			m_threadWorker = null;
			m_bDisposed = false;
			m_pRecorder = IntPtr.Zero;
			m_Async = Async;

			// Default format is 16-bit mono PCM at 8000 Hz with quality 0.
			SetRecordParameters(16, 1, 8000, 0);
		}
		
		~AudioRecorder()
		{
			Dispose(false);
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Runs from both Dispose and the finalizer. Managed objects are disposed only when
		/// disposing is true; the native handle and callback handle are released on both paths.
		/// </summary>
		private void Dispose(bool disposing)
		{
			if(m_bDisposed)
				return;

			// The native recorder is released before the encoder and stream it was opened with.
			if(m_pRecorder != IntPtr.Zero)
			{
				// On the finalizer path the callback's delegate may be collected already, so the
				// release must not call it.
				if(!disposing)
					AudioRecorderAPI.IAudioRec_SetCallback(m_pRecorder, null, 0);
				AudioRecorderAPI.IAudioRec_Release(m_pRecorder);
			}
			m_pRecorder = IntPtr.Zero;

			// Open suppressed finalization of the encoder and stream; re-registering lets their
			// own finalizers run if they are not disposed here.
			if(m_pEncoder != null)
				GC.ReRegisterForFinalize(m_pEncoder);
			if(m_pAudioStream != null)
				GC.ReRegisterForFinalize(m_pAudioStream);

			if(disposing)
			{
				if(m_pEncoder != null)
					m_pEncoder.Dispose();
				m_pEncoder = null;

				if(m_pAudioStream != null)
					m_pAudioStream.Dispose();
				m_pAudioStream = null;

				if(m_threadWorker != null)
					m_threadWorker.Dispose();
				m_threadWorker = null;
			}

			if(m_callbackFncHandle.IsAllocated)
				m_callbackFncHandle.Free();
			m_callbackFnc = null;

			// Open resets this to false, which allows a closed recorder to be reopened.
			m_bDisposed = true;
		}

		#region Open audio resource
		
		/// <summary>
		/// Sets recording parameters, like samples per sec, channels and bits per sample.
		/// </summary>
		public void SetRecordParameters(int bitsPerSample, byte channels, int samplesPerSec, byte quality)
		{
			m_pOpen.cQuality = quality;
			m_pOpen.Wfx.wFormatTag = 1; //WAV_FORMAT_PCM;
			m_pOpen.Wfx.wBitsPerSample = (ushort) bitsPerSample;
			m_pOpen.Wfx.nChannels = channels;
			m_pOpen.Wfx.nSamplesPerSec = (uint) samplesPerSec;
			// Integer math: 16-bit mono gives 1 * 16 / 8 = 2 bytes per block and 8000 * 2 = 16000
			// bytes per second; 16-bit stereo at 44100 Hz gives 4 and 176400.
			m_pOpen.Wfx.nBlockAlign = (ushort) (m_pOpen.Wfx.nChannels * m_pOpen.Wfx.wBitsPerSample/8);
			m_pOpen.Wfx.nAvgBytesPerSec = m_pOpen.Wfx.nSamplesPerSec * m_pOpen.Wfx.nBlockAlign;
		}

		/// <summary>
		/// Opens audio file for recording and chooses the encoder by the file extension. An existing file is replaced.
		/// </summary>
		/// <param name="fileName">Audio file path.</param>
		public void Open(string fileName)
		{
			Open(fileName, false);
		}

		/// <summary>
		/// Opens audio file for recording and chooses the encoder by the file extension.
		/// </summary>
		/// <param name="fileName">Audio file path.</param>
		/// <param name="resume">If set to false, an existing file is deleted first; otherwise recording resumes in it.</param>
		public void Open(string fileName, bool resume)
		{
			if(m_pRecorder != IntPtr.Zero)
				throw new System.IO.IOException(GetType().Name + " already open.");

			if(!resume && System.IO.File.Exists(fileName))
				System.IO.File.Delete(fileName);

			// Throws NotSupportedException when no registered codec matches the extension.
			m_pEncoder = AudioManager.GetEncoder(fileName);

			Open(null, fileName, resume);
		}

		/// <summary>
		/// Opens audio file for recording with the given encoder. An existing file is replaced.
		/// </summary>
		/// <param name="fileName">Audio file path.</param>
		/// <param name="codec">Type of encoder.</param>
		public void Open(string fileName, Codec codec)
		{
			Open(fileName, codec, false);
		}

		/// <summary>
		/// Opens audio file for recording with the given encoder.
		/// </summary>
		/// <param name="fileName">Audio file path.</param>
		/// <param name="codec">Type of encoder.</param>
		/// <param name="resume">If set to false, an existing file is deleted first; otherwise recording resumes in it.</param>
		public void Open(string fileName, Codec codec, bool resume)
		{
			if(m_pRecorder != IntPtr.Zero)
				throw new System.IO.IOException(GetType().Name + " already open.");

			if(!resume && System.IO.File.Exists(fileName))
				System.IO.File.Delete(fileName);

			m_pEncoder = AudioManager.GetEncoder(codec);

			Open(null, fileName, resume);
		}

		/// <summary>
		/// Opens audio stream for recording with the given encoder.
		/// </summary>
		/// <param name="stream">System.IO.Stream for recording</param>
		/// <param name="codec">Type of encoder.</param>
		public void Open(System.IO.Stream stream, Codec codec)
		{
			Open(stream, codec, false);
		}
		
		/// <summary>
		/// Opens audio stream for recording with the given encoder.
		/// </summary>
		/// <param name="stream">System.IO.Stream for recording</param>
		/// <param name="codec">Type of encoder.</param>
		/// <param name="resume">If set to true, recording resumes in the stream.</param>
		public void Open(System.IO.Stream stream, Codec codec, bool resume)
		{
			if(m_pRecorder != IntPtr.Zero)
				throw new System.IO.IOException(GetType().Name + " already open.");

			// The wrapper is owned by this recorder and disposed with it. Stream recordings pass
			// no file name.
			m_pAudioStream = new NativeStream(stream);
			m_pEncoder = AudioManager.GetEncoder(codec);

			Open(m_pAudioStream, null, resume);
		}

		/// <summary>
		/// Closes an open audio resource.
		/// </summary>
		/// <remarks>Please, use Dispose() method. This method is implemented for backward compatibility.</remarks>
		public void Close()
		{
			Dispose();
		}

		#endregion

		#region Recording
		
		/// <summary>
		/// Starts recording.
		/// </summary>
		public void Record()
		{
			IsDisposed();

			if(!AudioRecorderAPI.IAudioRec_Record(m_pRecorder))
				throw new AudioException("RecordAudioRecorder");
		}

		/// <summary>
		/// Stops or pause recording.
		/// </summary>
		public void Pause()
		{
			IsDisposed();

			if(!AudioRecorderAPI.IAudioRec_Pause(m_pRecorder))
				throw new AudioException("PauseAudioRecorder");
		}

		/// <summary>
		/// For update of file header (NSamples).
		/// </summary>
		/// <param name="size">Updates file header.</param>
		public void PrepareStreamSize(long size)
		{
			IsDisposed();

			// File recordings let the native recorder update the header; stream recordings move
			// the caller's stream to size instead.
			if(m_pAudioStream == null)
			{ 
				if(!AudioRecorderAPI.IAudioRec_PrepareFileSize(m_pRecorder, (uint) size))
					throw new AudioException("PrepareStreamSizeAudioRecorder");
			}
			else
			{
				m_pAudioStream.BaseStream.Position = size;
			}
		}

		/// <summary>
		/// Gets recording time in seconds.
		/// </summary>
		public int Length
		{
			get
			{
				IsDisposed();

				return (int) AudioRecorderAPI.IAudioRec_GetLength(m_pRecorder);
			}
		}

		/// <summary>
		/// Gets recording size in bytes.
		/// </summary>
		public long StreamSize
		{
			get
			{
				IsDisposed();

				return AudioRecorderAPI.IAudioRec_GetFileSize(m_pRecorder);
			}
		}

		/// <summary>
		/// Sets position (in seconds).
		/// If the audio resource has to be open, then new data (recorded audio) are always appended to the end of file.
		/// </summary>
		public long Position
		{
			set
			{
				IsDisposed();

				if(!AudioRecorderAPI.IAudioRec_SetPosition(m_pRecorder, (uint)value))
					throw new AudioException("SetPositionAudioRecorder");
			}
		}

		/// <summary>
		/// Gets state of recording.
		/// </summary>
		public AudioState State
		{
			get
			{
				// Does not call IsDisposed, so it reports Closed instead of throwing when never
				// opened or after Dispose.
				if(m_pRecorder != IntPtr.Zero)
				{
					int recorderState = AudioRecorderAPI.IAudioRec_GetState(m_pRecorder, true);

					// Without the opened bit the state is Closed, whatever the other bits say.
					if((recorderState & ARS_OPENED) == 0)
						return AudioState.Closed;
					else
						switch (recorderState & ARS_RECORD_MASK)
						{
							case ARS_RECORDING: return AudioState.Recording;
							case ARS_PAUSED: return AudioState.Paused;
							case ARS_OPENED: 
							case ARS_STOPPED:
							default: return AudioState.Stopped;
						}
				}
				else
					return AudioState.Closed;
			}
		}

		/// <summary>
		/// Gets utilization of the device. Returned value has range from 0 to 100.
		/// </summary>
		public int Utilization
		{
			get
			{
				IsDisposed();

				return AudioRecorderAPI.IAudioRec_GetUtilization(m_pRecorder);
			}
		}

		/// <summary>
		/// If AudioRecord is opened then this property return need buffer for synchronous recording.
		/// </summary>
		/// <remarks>If you change length for the open AudioRecorder, then you must close and open the AudioRecorder again.</remarks>
		public static int BufferLength
		{
			get 
			{
				return AudioRecorderAPI.GetAudioRecBufferLength();
			}
			set
			{
				AudioRecorderAPI.SetAudioRecBufferLength(value);
			}
		}

		public AudioFilterCollection Filters
		{
			get { return m_filterCollection; }
		}

		public AudioEncoder Encoder
		{
			get
			{
				IsDisposed();

				return m_pEncoder;
			}
		}

		#endregion

		#region Internal

		void Open(NativeStream pStream, string name, bool resume)
		{
			// A new message window for each open. Its WndProc runs on the thread that created it,
			// so the events are raised on the thread that called Open, which needs a message loop.
			m_threadWorker = new AudioRecorder.ThreadWorker(this);

			// While the native recorder holds the encoder and stream, their finalizers must not
			// release them; Dispose re-registers both.
			GC.SuppressFinalize(m_pEncoder);
			if(m_pAudioStream != null)
				GC.SuppressFinalize(m_pAudioStream);
			// A previous Dispose suppressed this finalizer; re-registering keeps a reopened
			// recorder released even if it is never disposed.
			GC.ReRegisterForFinalize(this);

			m_bDisposed = false;

			// Create recorder
			if(!AudioRecorderAPI.IAudioRec_CreateAudioRec(ref m_pRecorder))
				throw new AudioException("CreateAudioRecorder");

			AudioRecorderAPI.IAudioRec_SetFilter(m_pRecorder, m_filterCollection.GetFirstFilter());

			// Open recorder
			SAudioRecOpen pOpen = new SAudioRecOpen();
			pOpen.m_bResume = resume;
			pOpen.m_pEncName = IntPtr.Zero;
			if(name != null)
				pOpen.m_pFileName = Marshal.StringToBSTR(name);
			else
				pOpen.m_pFileName = IntPtr.Zero;

			// The file name and encoder properties are freed right after IAudioRec_Open returns,
			// whatever its result, so the native side must not keep these pointers.
			pOpen.m_pEncProp = Marshal.AllocHGlobal(Marshal.SizeOf(m_pOpen));
			Marshal.StructureToPtr(m_pOpen, pOpen.m_pEncProp, false);
			IntPtr streamPointer = pStream != null ? pStream.IOStream : IntPtr.Zero;
			bool ret = AudioRecorderAPI.IAudioRec_Open(m_pRecorder, ref pOpen, streamPointer, m_pEncoder.IAudioEncoder, m_Async);
			if(pOpen.m_pFileName != IntPtr.Zero)
				Marshal.FreeBSTR(pOpen.m_pFileName);
			if(pOpen.m_pEncProp != IntPtr.Zero)
				Marshal.FreeHGlobal(pOpen.m_pEncProp);

			if(!ret)
				throw new AudioException("OpenAudioRecorder");

			// Set callback
			m_callbackFnc = new AudioRecorderAPI.AudioRecorderCallback(CallbackFnc);
			if(m_callbackFnc != null)
			{
				// The field keeps the delegate alive as long as this recorder; a weak handle
				// does not root the recorder, so one that is never disposed is still finalized.
				m_callbackFncHandle = GCHandle.Alloc(m_callbackFnc, GCHandleType.Weak);
				if(!AudioRecorderAPI.IAudioRec_SetCallback(m_pRecorder, m_callbackFnc, 0))
					throw new AudioException("SetCallbackAudioRecorder");
			}
		}

		/// <summary>
		/// ObjectDisposedException after Dispose; NullReferenceException when no open has
		/// succeeded.
		/// </summary>
		void IsDisposed()
		{
			if(m_bDisposed)
				throw new System.ObjectDisposedException(GetType().Name);

			if(m_pRecorder == IntPtr.Zero)
				throw new NullReferenceException(GetType().Name + " not open.");
		}

		#endregion

		#region Events

		#region AsyncCompleted

		/// <summary>
		/// Occurs after completing of asynchronous call.
		/// </summary>
		public event AsynCompletedEventHandler AsyncCompleted;

		/// <summary>
		/// Hidden window that receives the messages posted by CallbackFnc and raises the events on
		/// its own thread.
		/// </summary>
		private class ThreadWorker : Microsoft.WindowsCE.Forms.MessageWindow
		{
			AudioRecorder m_pRecorder = null;
			
			public ThreadWorker(AudioRecorder recorder)
			{
				m_pRecorder = recorder;
			}

			protected override void WndProc(ref Microsoft.WindowsCE.Forms.Message m)
			{
				// Only WM_USER + 1 to WM_USER + 15 are handled; every message still reaches
				// base.WndProc.
				if(m.Msg > Constants.WM_USER && m.Msg < Constants.WM_USER + 16)
				{
					AudioState state = AudioState.Unknown;
					try
					{
						switch (m.Msg - Constants.WM_USER)
						{
							case ARCM_OPEN: state = AudioState.Opened; break;
							case ARCM_CLOSE: state = AudioState.Closed; break;
							case ARCM_RECORD: state = AudioState.Recording; break;
							case ARCM_PAUSE: state = AudioState.Paused; break;
							case ARCM_PREPAREFILESIZE: state = AudioState.PrepareFileSize; break;
							case ARCM_SETPOSITION: state = AudioState.SetPosition; break;

							default :
								state = AudioState.Unknown;
								break;
						}

						// A zero WParam means the native operation failed; throwing sends it to
						// the catch, which raises AsyncError with the same state.
						if(m.WParam == IntPtr.Zero)
							throw new AudioException("CallbackAudioRecorder");

						// An exception thrown by an AsyncCompleted handler is also caught and
						// reported through AsyncError.
						if(m_pRecorder != null)
							m_pRecorder.OnAsyncCompleted(new AsyncCompletedEventArgs(state, ((int)m.LParam != 0)));
					}
					catch (Exception ex)
					{
						if(m_pRecorder != null)
							m_pRecorder.OnAsyncError(new AsyncErrorEventArgs(state, ((int)m.LParam != 0), ex));
					}
				}
				base.WndProc (ref m);
			}
		}

		protected virtual void OnAsyncCompleted(AsyncCompletedEventArgs e)
		{
			if(AsyncCompleted != null)
				AsyncCompleted(this, e);
		}

		#endregion

		#region AsyncError

		/// <summary>
		/// Occurs after failing of asynchronous call.
		/// </summary>
		public event AsyncErrorEventHandler AsyncError;

		protected virtual void OnAsyncError(AsyncErrorEventArgs e)
		{
			if(AsyncError != null)
				AsyncError(this, e);
		}
		
		#endregion

		#region CallbackFnc

		/// <summary>
		/// Called by the native recorder, possibly on another thread. It only posts a message, so
		/// the events run later on the message window's thread. Returns 0 in every case.
		/// </summary>
		private int CallbackFnc(IntPtr pSender, int msg, int wParam, int lParam, int Param)
		{
			// Callbacks that carry a different recorder handle are ignored.
			if(pSender != m_pRecorder)
				return 0;

			if (m_threadWorker != null)
			{
				Microsoft.WindowsCE.Forms.Message m = Microsoft.WindowsCE.Forms.Message.Create(m_threadWorker.Hwnd, Constants.WM_USER + msg, (IntPtr)wParam, (IntPtr)lParam);
				Microsoft.WindowsCE.Forms.MessageWindow.PostMessage(ref m);
			}
			return 0;
		}

		#endregion

		#endregion
	}
}
