using System;

namespace Renvaren.Audio
{
    public delegate void AsynCompletedEventHandler(Object sender, AsyncCompletedEventArgs e);

	/// <summary>
	/// Occurs when an asynchronous event completes successfully.
	/// </summary>
	public class AsyncCompletedEventArgs : EventArgs
	{
		/// <summary>
		/// Taken from the native message code; Unknown when the code is not recognized.
		/// </summary>
		private AudioState m_state;

		/// <summary>
		/// Set when the native message carries a nonzero LParam.
		/// </summary>
		private bool m_bResume;

		/// <summary>
		/// State when an asynchronous event completed successfully.
		/// </summary>
		public AudioState State
		{
			get { return m_state; }
		}

		/// <summary>
		/// True if asynchronous event is recording; false if is stopping or opening.
		/// </summary>
		public bool Resume
		{
			get { return m_bResume; }
		}

		/// <summary>
		/// Construct AsyncCompletedEventArgs
		/// </summary>
		/// <param name="state">State when an asynchronous event completed successfully.</param>
		/// <param name="resume">True if asynchronous event is recording; false if is stopping or opening.</param>
		public AsyncCompletedEventArgs(AudioState state, bool resume)
		{
			m_state = state;
			m_bResume = resume;
		}
	}
}
