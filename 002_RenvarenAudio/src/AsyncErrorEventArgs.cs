using System;

namespace Renvaren.Audio
{
    public delegate void AsyncErrorEventHandler(Object sender, AsyncErrorEventArgs e);

	/// <summary>
	/// AsyncErrorEventArgs
	/// </summary>
	public class AsyncErrorEventArgs : AsyncCompletedEventArgs
	{
		private Exception m_exception;

		private bool m_handled = false;

		/// <summary>
		/// True if handled. Exception will not be throwing after signaling.
		/// </summary>
		public bool Handled
		{
			get { return m_handled; }
			set { m_handled = value; }
		}

		/// <summary>
		/// Initializes a new instance of the Renvaren.Audio.AsyncErrorEventArgs class.
		/// </summary>
		public AsyncErrorEventArgs () 
		{
			// The default instance carries no exception and inherits Closed with false.
			this.m_exception = null;
		}

		/// <summary>
		/// Initializes a new instance of the Renvaren.Audio.AsyncCompletedEventArgs class with a specified values state, parameter and exception. 
		/// </summary>
		/// <param name="state">
		/// Completed state of the audio player after callback.
		/// </param>
		/// <param name="parameter">
		/// The parameter meaning depends on the state.
		/// </param>
		/// <param name="exception">
		/// Occurred exception.
		/// </param>
		public AsyncErrorEventArgs(AudioState state, bool parameter, Exception exception) : base(state, parameter)
		{
			// This is either an AudioException for a failed native command or any exception thrown
			// by an AsyncCompleted handler.
			this.m_exception = exception;
		}

		/// <summary>
		/// Gets exception.
		/// </summary>
		public Exception Exception
		{
			get { return m_exception;}
		}

		/// <summary>
		/// Exception of asynchronous event. Is possible to recognize exceptions here.
		/// </summary>
		public Exception ChosenExceptionOrNull
		{
			get { return m_exception; }
		}
	}
}
