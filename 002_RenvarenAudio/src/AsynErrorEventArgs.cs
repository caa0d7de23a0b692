using System;

namespace Renvaren.Audio
{
    public delegate void AsyncErrorEventHandler(Object sender, AsyncErrorEventArgs e);

	/// <summary>
	/// Occurs when an asynchronous event fails.
	/// </summary>
	public class AsyncErrorEventArgs : EventArgs
	{
		/// <summary>
		/// The operation that failed; Unknown when the message code was not recognized.
		/// </summary>
		private AudioState m_state;

		/// <summary>
		/// Set when the native message carries a nonzero LParam, as in AsyncCompletedEventArgs.
		/// </summary>
		private bool m_resume;
		
		/// <summary>
		/// From AudioRecorder this is an AudioException when the native call reported failure, or
		/// whatever an AsyncCompleted handler threw.
		/// </summary>
		private System.Exception m_choosenExceptionOrNull;
		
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
		/// State when an asynchronous event failed.
		/// </summary>
		public AudioState State
		{
			get { return m_state; }
		}

		/// <summary>
		/// True if asynchronous event was recording; false if was stopping or opening.
		/// </summary>
		public bool Resume
		{
			get { return m_resume; }
		}
		/// <summary>
		/// Exception of asynchronous event. Is possible to recognize exceptions here.
		/// </summary>
		public System.Exception ChosenExceptionOrNull
		{
			get { return m_choosenExceptionOrNull; }
		}

		/// <summary>
		/// Construct AsyncErrorEventArgs.
		/// </summary>
		/// <param name="state">State when an asynchronous event failed.</param>
		/// <param name="resume">True if asynchronous event was recording; false if was stopping or opening.</param>
		/// <param name="exception">Exception of asynchronous event. Is possible to recognize exceptions here.</param>
		public AsyncErrorEventArgs(AudioState state, bool resume, System.Exception exception)
		{
			m_state = state;
			m_resume = resume;
			m_choosenExceptionOrNull = exception;
		}
	}
}
