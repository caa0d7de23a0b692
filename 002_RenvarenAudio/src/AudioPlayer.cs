using System;
using System.IO;
using System.Runtime.InteropServices;

using Microsoft.WindowsCE.Forms;
using Renvaren.Audio.Internal;

namespace Renvaren.Audio
{
	#region AudioPlayer
	/// <summary>
	/// Controls a wave-form audio player.
	/// </summary>
	/// <remarks>
	///	Threads.<br/>
	///	AudioPlayer cannot be used on more than limited number of threads. All player methods
	///	should be called from the same thread that created instance of player. 
	/// </remarks>
	public class AudioPlayer : IDisposable
	{
		#region Private members
		/// <summary>
		/// Bit 0 marks an open player. Playback state lives in bits 1 to 3.
		/// </summary>
		private const int APS_OPENED			= 0x00000001;
		private const int APS_STOPPED			= 0x00000000;
		private const int APS_PLAYING			= 0x00000002;
		private const int APS_PAUSED			= 0x00000004;
		/// <summary>
		/// Forwarding is PAUSED|PLAYING = 6, so testing the PAUSED bit alone would also match
		/// forwarding. State therefore compares the whole masked value.
		/// </summary>
		private const int APS_FORWARDING		= APS_PAUSED|APS_PLAYING; // thread suspended for playback
		private const int APS_REWINDING			= 0x00000008;
		/// <summary>
		/// The mask is 0x0E and drops the opened bit. For example, state 0x07 masks to 0x06, which
		/// is Forwarding.
		/// </summary>
		private const int APS_PLAYBACK_MASK		= APS_REWINDING|APS_PAUSED|APS_PLAYING; // playback state
		
		/// <summary>
		/// Native command codes. They arrive as window messages offset by 1024.
		/// </summary>
		private const int APCM_OPEN				= 0x00000001;
		private const int APCM_CLOSE			= 0x00000002;
		private const int APCM_PLAY				= 0x00000003;
		private const int APCM_PAUSE			= 0x00000004;
		private const int APCM_STOP				= 0x00000005;
		private const int APCM_FORWARD			= 0x00000006;
		private const int APCM_REWIND			= 0x00000007;
		private const int APCM_SETPOSITION		= 0x00000008;

		private IntPtr m_pPlayer = IntPtr.Zero;
		private AudioDecoder m_pDecoder = null;		// decoder
		private NativeStream m_pAudioStream = null; // stream
		private bool m_bDisposed = false;			// Flag: Has Dispose already been called?
		private ushort m_Volume;					// Volume
		private ThreadWorker m_threadWorker = null;
		private bool m_Async = true;

		private Imports.AudioPlayer.AudioPlayerCallback m_callbackFnc = null;
		private GCHandle m_callbackFncHandle;

		private AudioFilterCollection m_filterCollection = new AudioFilterCollection();

		/// <summary>
		/// Created on the thread that opens the player. Native callbacks are posted to this window
		/// so events are raised on that thread.
		/// </summary>
		private class ThreadWorker : MessageWindow 
		{
			private AudioPlayer m_pPlayer;

			public ThreadWorker(AudioPlayer player)
			{
				this.m_pPlayer = player;
			}

			protected override void WndProc(ref Microsoft.WindowsCE.Forms.Message m)
			{
				// Only messages 1025 to 1039 are handled, which are command codes 1 to 15.
				// Everything else goes straight to the base.
				if (m.Msg > Constants.WM_USER && m.Msg < Constants.WM_USER + 16)
				{
					AudioState audioState = AudioState.Unknown;
					try
					{
						switch (m.Msg - Constants.WM_USER) 
						{
							case AudioPlayer.APCM_OPEN: audioState = AudioState.Opened; break;
							case AudioPlayer.APCM_CLOSE: audioState = AudioState.Closed; break;
							case AudioPlayer.APCM_PLAY: audioState = AudioState.Playing; break;
							case AudioPlayer.APCM_PAUSE: audioState = AudioState.Paused; break;
							case AudioPlayer.APCM_STOP: audioState = AudioState.Stopped; break;
							case AudioPlayer.APCM_FORWARD: audioState = AudioState.Forwarding; break;
							case AudioPlayer.APCM_REWIND: audioState = AudioState.Rewinding; break;
							case AudioPlayer.APCM_SETPOSITION: audioState = AudioState.SetPosition; break;
							default: audioState = AudioState.Unknown; break;
						}

						// A zero wParam means the native command failed. The throw is caught below
						// and raised as AsyncError with the mapped state.
						if (((int)m.WParam) == 0) 
						{
							throw new AudioException("CallbackAudioPlayer");
						}
						else if (m_pPlayer!=null)
						{
							m_pPlayer.OnAsyncCompleted( new AsyncCompletedEventArgs(audioState, (int)m.LParam != 0));
						}
					}
					catch (Exception e)
					{
						// Exceptions thrown by AsyncCompleted handlers are also routed to
						// AsyncError.
						if (m_pPlayer!=null) m_pPlayer.OnAsyncError( new AsyncErrorEventArgs(audioState,
							(int)m.LParam != 0, e));
					}
				}
				// Every message, handled or not, still reaches the base WndProc.
				base.WndProc(ref m);
			}
		}

		#endregion

		#region Public members
		/// <summary>
		/// Initializes a new instance of the Renvaren.Audio.AudioPlayer class.
		/// </summary>
		public AudioPlayer() : this(true) 
		{
		}

		/// <summary>
		/// Initializes a new instance of the Renvaren.Audio.AudioPlayer class and specifies a Boolean value indicating whether asynchronous callbacks will be used.
		/// </summary>
		/// <param name="Async">
		/// If true, the callback invoker will receive notifications asynchronously; otherwise, false. 
		/// </param>
		public AudioPlayer(bool Async) 
		{
			m_threadWorker = null;
			m_bDisposed = false;
			this.m_pPlayer = IntPtr.Zero;
			this.m_Async = Async;
			// 0xFFFF is the starting volume. It is applied at the end of Open, once the native
			// player exists.
			this.m_Volume = 0xFFFF;
		}
		
		/// <summary>
		/// Destructs an instance of the Renvaren.Audio.AudioPlayer class.
		/// </summary>
		~AudioPlayer() 
		{
			Dispose(false);
		}
		
		/// <summary>
		/// Releases all resources used by the current instance of the Renvaren.Audio.AudioPlayer class.
		/// </summary>
		public void Dispose()
		{
			// Dispose of the managed and unmanaged resources
			Dispose(true);

			// Tell the garbage collector that the object doesn't require any
			// cleanup when collected since Dispose was called explicitly.
			GC.SuppressFinalize(this);
		}


		/// <summary>
		/// Repeat calls return early. Open resets m_bDisposed, so a closed player can be opened
		/// again.
		/// </summary>
		private void Dispose( bool disposing ) 
		{
			if (m_bDisposed)
				return;
				
			if ( this.m_pPlayer != IntPtr.Zero ) 
			{
				// The native player is released before the decoder and stream it reads from.
				Imports.AudioPlayer.IAudioPlayer_Release( this.m_pPlayer );
			}
			this.m_pPlayer = IntPtr.Zero;

			if (m_pDecoder!=null) 
			{
				// Open suppressed these finalizers while the native player used the objects. They
				// are restored so the objects can still clean up on the finalizer path.
				GC.ReRegisterForFinalize(m_pDecoder);
			}

			if (m_pAudioStream!=null) 
			{
				GC.ReRegisterForFinalize(m_pAudioStream);
			}


			// If disposing equals true, dispose all managed 
			// and unmanaged resources
			if (disposing)
			{
				// Dispose all managed resources
				if (m_pDecoder!=null) 
					this.m_pDecoder.Dispose();
				this.m_pDecoder = null;

				if (this.m_pAudioStream!=null)
					this.m_pAudioStream.Dispose();
				this.m_pAudioStream = null;

				// release managed
				if (m_threadWorker != null)
					m_threadWorker.Dispose();
				m_threadWorker = null;
			}
			
			// The callback handle is freed only after the native player is gone, and on both
			// paths.
			if (m_callbackFncHandle.IsAllocated)
				m_callbackFncHandle.Free();
			m_callbackFnc = null;

			m_bDisposed = true;
		}

		#region AudioPlayer Methods

		/// <summary>
		/// Opens the specified file for wave-form buffer playback.
		/// </summary>
		/// <param name="fileName">
		/// Name of the file for playback.
		/// </param>
		/// <remarks>
		/// Threads.<br/>
		/// This method should only be called from thread that created controled audio player.
		/// The decoder is determined by file extension. Audio format is determined by file header.
		/// </remarks>
		public void Open(String fileName)
		{
			// Opening is allowed only while no native player exists.
			if ( this.m_pPlayer != IntPtr.Zero )
			{
				throw new IOException(GetType().Name + " already open.");
			}

			this.m_pDecoder = AudioManager.GetDecoder(fileName);

			Open( null, fileName );
		}

		/// <summary>
		/// Opens specified file for wave-form buffer playback and decodes it using decoder specified by codec.
		/// </summary>
		/// <param name="fileName">
		/// Name of the file for playback.
		/// </param>
		/// <param name="codec">
		/// Codec that defines the audio decoder used to decode the file.
		/// </param>
		/// <remarks>
		/// Threads.<br/>
		/// This method should only be called from thread that created controled audio player.
		/// </remarks>
		public void Open(String fileName, Codec codec) 
		{
			if ( this.m_pPlayer != IntPtr.Zero )
			{
				throw new IOException(GetType().Name + " already open.");
			}

			this.m_pDecoder = AudioManager.GetDecoder(codec);

			Open( null, fileName );
		}

		/// <summary>
		/// Opens a specified audio stream for buffered playback and decodes it using decoder specified by codec.
		/// </summary>
		/// <param name="stream">
		/// The audio stream that contains the audio to play.
		/// </param>
		/// <param name="codec">
		/// Codec that defines the audio decoder used to decode the audio stream.
		/// </param>
		/// <remarks>
		/// Threads.<br/>
		/// This method should only be called from thread that created controled audio player.
		/// You have to specify correct <b>codec</b> for the stream. Decoder is not able to 
		/// determine audio format because it does not know stream pointer position at the time of the 
		/// open stream. Use custom  <see cref="ManagedStream" /> object for the streaming if that is the 
		/// problem.
		/// </remarks>
		public void Open(Stream stream, Codec codec)
		{
			if ( this.m_pPlayer != IntPtr.Zero )
			{
				throw new IOException(GetType().Name + " already open.");
			}

			// The stream is wrapped for native access, and a null file name is passed so the
			// native player reads from the stream.
			this.m_pAudioStream = new NativeStream(stream);
			this.m_pDecoder = AudioManager.GetDecoder(codec);

			Open( this.m_pAudioStream, null );
		}

		/// <summary>
		/// Starts or resumes playback.
		/// </summary>
		/// <remarks>
		/// Threads.<br/>
		/// This method should only be called from thread that created controled audio player.
		/// </remarks>
		public void Play() 
		{
			
			// Throws when the player is disposed or was never opened.
			IsDisposed();

			if (!Imports.AudioPlayer.IAudioPlayer_Play(m_pPlayer)) 
			{
				throw new AudioException("PlayAudioPlayer");
			}
		}

		/// <summary>
		/// Pauses playback.
		/// </summary>
		/// <remarks>
		/// Threads.<br/>
		/// This method should only be called from thread that created controled audio player.
		/// </remarks>
		public void Pause() 
		{
			
			IsDisposed();

			if (!Imports.AudioPlayer.IAudioPlayer_Pause(m_pPlayer)) 
			{
				throw new AudioException("PauseAudioPlayer");
			}
		}

		/// <summary>
		/// Stops playback.
		/// </summary>
		/// <remarks>
		/// Threads.<br/>
		/// This method should only be called from thread that created controled audio player.
		/// </remarks>
		public void Stop() 
		{
			
			IsDisposed();

			if (!Imports.AudioPlayer.IAudioPlayer_Stop(m_pPlayer)) 
			{
				throw new AudioException("StopAudioPlayer");
			}
		}

		/// <summary>
		/// Closes the opened audio for buffered playback.
		/// </summary>
		/// <remarks>
		/// Threads.<br/>
		/// This method should only be called from thread that created controled audio player.
		/// </remarks>
		public void Close()
		{
			// Close is Dispose. The same instance can afterwards be opened again.
			Dispose();
		}

		/// <summary>
		/// Fast displaces playback position.
		/// </summary>
		/// <param name="start">
		/// Sets forward displacing state.
		/// </param>
		/// <remarks>
		/// Threads.<br/>
		/// This method should only be called from thread that created controled audio player.
		/// Can be placed after <see cref="Renvaren.Audio.AudioPlayer.Play " /> function only.
		/// </remarks>
		public void Forward(bool start) 
		{
			IsDisposed();

			if (!Imports.AudioPlayer.IAudioPlayer_Forward(m_pPlayer, start)) 
			{
				throw new AudioException("ForwardAudioPlayer");
			}
		}

		/// <summary>
		/// Fast reverse displaces playback position.
		/// </summary>
		/// <param name="start">
		/// Sets backward displacing state.
		/// </param>
		/// <remarks>
		/// Threads.<br/>
		/// This method should only be called from thread that created controled audio player.
		/// Can be placed after <see cref="Renvaren.Audio.AudioPlayer.Play " /> function only.
		/// </remarks>
		public void Rewind(bool start) 
		{
			IsDisposed();

			if (!Imports.AudioPlayer.IAudioPlayer_Rewind(m_pPlayer, start)) 
			{
				throw new AudioException("RewindAudioPlayer");
			}
		}
		#endregion

		// Private audio player methods
		private void Open(NativeStream pStream, string fileName) 
		{
			// The worker is created on the calling thread, so posted callbacks come back to this
			// thread.
			this.m_threadWorker = new ThreadWorker(this);
		
			// The decoder and stream must not be finalized while the native player uses them.
			// Dispose re-registers them.
			GC.SuppressFinalize(m_pDecoder);	// unregister for finalisation
			if (m_pAudioStream!=null) 
			{ 
				GC.SuppressFinalize(m_pAudioStream); 
			}
			// An earlier Close suppressed this object's finalizer. Reopening needs it back so the
			// native player is released.
			GC.ReRegisterForFinalize(this);

			this.m_bDisposed = false;

			// m_pPlayer is set before any later step can throw, so Dispose or the finalizer still
			// releases it.
			bool ret = Imports.AudioPlayer.IAudioPlayer_CreateAudioPlayer( ref this.m_pPlayer );
			if (!ret) 
			{ 				
				throw new AudioException("CreateAudioPlayer");
			}

			ret = Imports.AudioPlayer.IAudioPlayer_Init(this.m_pPlayer, m_Async);
			if (!ret) 
			{
				throw new AudioException("InitAudioPlayer");
			}

			// The filter chain is linked before the file or stream is opened. An empty collection
			// passes IntPtr.Zero.
			Imports.AudioPlayer.IAudioPlayer_SetFilter( this.m_pPlayer, this.m_filterCollection.GetFirstFilter() );

			// There is exactly one source: a file name with no stream, or a stream with a null
			// name.
			IntPtr nativeStream = (pStream==null) ? IntPtr.Zero : pStream.IOStream;
			ret = Imports.AudioPlayer.IAudioPlayer_Open( this.m_pPlayer, fileName, nativeStream, this.m_pDecoder.IAudioDecoder );
			if (!ret) 
			{
				throw new AudioException("OpenAudioPlayer");
			}

			this.m_callbackFnc = new Renvaren.Audio.Imports.AudioPlayer.AudioPlayerCallback(this.CallbackFnc);
			if (this.m_callbackFnc!=null) 
			{
				// The handle keeps the delegate alive while native code holds it. Dispose frees
				// it.
				this.m_callbackFncHandle = GCHandle.Alloc(this.m_callbackFnc);
				if (!Imports.AudioPlayer.IAudioPlayer_SetCallback( this.m_pPlayer, this.m_callbackFnc, 0 )) 
				{
					throw new AudioException("SetCallbackAudioPlayer");
				}
			}

			// Reapplies the stored volume. m_Volume survives Close, so a reopened player keeps its
			// last volume.
			this.Volume = this.m_Volume;
		}

		private void IsDisposed()
		{
			if (m_bDisposed)
			{
				throw new ObjectDisposedException(GetType().Name);
			}
			if ( this.m_pPlayer == IntPtr.Zero ) 
			{
				// A player that was never opened is reported as NullReferenceException, not
				// ObjectDisposedException.
				throw new NullReferenceException(GetType().Name + " not open.");
			}
		}
		#endregion

		#region Public properties
		/// <summary>
		/// Gets or sets the volume for audio playback. 
		/// </summary>
		/// <remarks>
		/// Threads.<br/>
		/// This method should only be called from thread that created audio player.<br/>
		/// Note: When the headphone jack is plugged-in, the phone mutes the speakers.
		/// Possible work-around to solve this problem is to play the sound file before plugging-in 
		/// the headphone jack. Turn on the headphone jack while the sound file is being played. 
		/// This overrides the speaker mute and the file plays at the expected volume through 
		/// the headphones.
		/// </remarks>
		public ushort Volume
		{			
			get 
			{ 
				IsDisposed();
				return m_Volume;
			} 
			set 
			{ 
				IsDisposed();
				// The native result is not checked. The stored value is updated in any case.
				Imports.AudioPlayer.IAudioPlayer_SetVolume( m_pPlayer, value );
				m_Volume = value;
			}
		}
		
		/// <summary>
		/// Returns audio decoder properties.
		/// </summary>
		public AudioDecoderProperties Properties 
		{
			get 
			{

				// There is no IsDisposed check here. After Dispose(true) the decoder is null and
				// this throws AudioException.
				if (this.m_pDecoder!=null) 
				{
					return this.m_pDecoder.Properties;
				}
				else {	throw new AudioException("PropertiesAudioPlayer -> Decoder not open."); }
			}
		}

		/// <summary>
		/// Gets or sets current position (number of uncompressed bytes from beginning) of audio being played back.
		/// </summary> 
		/// <remarks>
		/// Threads.<br/>
		/// This method should only be called from thread that created audio player.
		/// <br/><b>Note: GetPosition</b> is vulnerable in that it will return garbage if called while the audio player is in the process of closing the media. Use it very carefully.
		/// </remarks>
		public int Position 
		{		
			get 
			{ 
				IsDisposed();
				return Imports.AudioPlayer.IAudioPlayer_GetPosition( m_pPlayer ); 
			}
			set 
			{ 
				IsDisposed();
				if (!Imports.AudioPlayer.IAudioPlayer_SetPosition( m_pPlayer, value )) 
				{
					throw new AudioException("SetPositionAudioPlayer");
				}
			}
		}
		
		/// <summary>
		/// Returns audio player state (playback status).
		/// </summary>
		/// <remarks>
		/// Threads.<br/>
		/// This method should only be called from thread that created audio player.
		/// </remarks>
		public AudioState State 
		{			
			get {
				if ( m_pPlayer != IntPtr.Zero ) 
				{
					int state = Imports.AudioPlayer.IAudioPlayer_GetState( m_pPlayer, true );

					// When the opened bit is clear, the result is Closed whatever the other bits
					// hold.
					if ((state & AudioPlayer.APS_OPENED)==0) 
						return AudioState.Closed;

					// For example, 0x03 gives Playing and 0x07 gives Forwarding. Unlisted values
					// such as 0x0A fall to Stopped.
					switch (state & AudioPlayer.APS_PLAYBACK_MASK) 
					{
						case AudioPlayer.APS_PLAYING: return AudioState.Playing;
						case AudioPlayer.APS_PAUSED: return AudioState.Paused;
						case AudioPlayer.APS_STOPPED: default: return AudioState.Stopped;
						case AudioPlayer.APS_FORWARDING: return AudioState.Forwarding;
						case AudioPlayer.APS_REWINDING: return AudioState.Rewinding;
					}
				}
				return AudioState.Closed; 
			}
		}

		/// <summary>
		/// Gets or sets length of audio player buffer in milliseconds. Note the shortest length possible is 100ms.
		/// </summary>
		/// <remarks>If containing computer is severely overloaded, the buffer may underflow and playback may become jerky. If this happens,
		///	it may be necessary to increase the buffer length. Optionally, the buffers may be given higher priority in NK.exe or even mcqm.exe;
		///	the default priority for our threads is 100, compared to 220 for the NDIS drivers.
		///	A larger buffer uses more memory and imposes longer latency on playback than does a smaller buffer. Audio longer than the buffer
		///	is streamed from file or memory as playback proceeds.
		///	</remarks>
		public static int BufferLength
		{
			// Static and native-wide, so it applies to every player rather than to one instance.
			get { return Imports.AudioPlayer.GetAudioPlayerBufferLength(); }
			set { Imports.AudioPlayer.SetAudioPlayerBufferLength(value); }
		}
		
		/// <summary>
		/// Gets audio filter collection object. Filters are performed in the same order what as they are added into the collection.
		/// </summary>
		public AudioFilterCollection Filters
		{		
			get { return m_filterCollection; }
		}

		/// <summary>
		/// Returns audio decoder object.
		/// </summary>
		/// <remarks>
		/// Threads.<br/>
		/// This method should only be called from thread that created audio player.
		/// </remarks>
		public AudioDecoder Decoder
		{			
			get
			{
				IsDisposed();
				return m_pDecoder;
			}
		}
		#endregion

		#region Async events
		/// <summary>
		/// Handles AsyncCompleted event.
		/// </summary>
		public event AsynCompletedEventHandler AsyncCompleted;
		/// <summary>
		/// AsyncError event.
		/// </summary>
		public event AsyncErrorEventHandler AsyncError;

		/// <summary>
		/// Callback to be issued.
		/// </summary>
		/// <param name="pSender">
		/// Object issued of callback.
		/// </param>
		/// <param name="msg">Only <b>APCM_CLOSE</b> and <b>APCM_STOP</b> commands can be caught (in this release). </param>
		/// <param name="wParam">
		/// Function status: TRUE - execution was ok, FALSE - error.
		/// </param>
		/// <param name="lParam">Method that initiated suspension of the playback. </param>
		/// <param name="Param">Always 0. </param>
		/// <returns>
		/// Always returns S_OK.
		/// </returns>
		private int CallbackFnc(IntPtr pSender, int msg, int wParam, int lParam, int Param) 
		{
			// Runs on a native thread. Callbacks from other players are ignored, and the event is
			// posted instead of raised here.
			if (pSender == this.m_pPlayer) 
			{
				// After Dispose the worker is null, so late callbacks are dropped.
				if (this.m_threadWorker!=null) 
				{
					Microsoft.WindowsCE.Forms.Message message = Microsoft.WindowsCE.Forms.Message.Create(this.m_threadWorker.Hwnd, 
						Constants.WM_USER + msg,	(IntPtr) wParam, (IntPtr)lParam);
								
					Microsoft.WindowsCE.Forms.MessageWindow.PostMessage( ref message );
				}
			}
			// Native code always receives 0.
			return 0;
		}

		/// <summary>
		/// Raises the AsyncCompleted event.
		/// </summary>
		/// <param name="e">
		/// A AsyncCompletedEventArgs that contains the event data.
		/// </param>
		protected virtual void OnAsyncCompleted( AsyncCompletedEventArgs e )
		{
			// Events without subscribers are skipped.
			if (AsyncCompleted!=null)
				AsyncCompleted(this, e);
		}
		/// <summary>
		/// Raises the AsyncError event.
		/// </summary>
		/// <param name="e">
		/// A AsyncErrorEventArgs that contains the event data.
		/// </param>
		protected virtual void OnAsyncError( AsyncErrorEventArgs e )
		{
			if (AsyncError!=null)
				AsyncError(this, e);
		}
		#endregion
	}
	#endregion
}
