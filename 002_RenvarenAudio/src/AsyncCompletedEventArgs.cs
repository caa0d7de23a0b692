using System;

namespace Renvaren.Audio
{
    public delegate void AsynCompletedEventHandler(Object sender, AsyncCompletedEventArgs e);

	/// <summary>
	/// AsyncCompletedEventArgs
	/// </summary>
	public class AsyncCompletedEventArgs : EventArgs
	{
		private AudioState m_State;
		private bool m_parameter;

		/// <summary>
		/// Initializes a new instance of the Renvaren.Audio.AsyncCompletedEventArgs class.
		/// </summary>
		public AsyncCompletedEventArgs() 
		{
			// The default instance reports Closed with a false parameter.
			this.m_State = AudioState.Closed;
			this.m_parameter = false;
		}

		/// <summary>
		/// Initializes a new instance of the Renvaren.Audio.AsyncCompletedEventArgs class with a specified values state and parameter. 
		/// </summary>
		/// <param name="state">
		/// Completed state of the audio player after callback.
		/// </param>
		/// <param name="parameter">
		/// The parameter meaning depends on the state.
		/// </param>
		public AsyncCompletedEventArgs(AudioState state, bool parameter)  
		{
			// The meaning of parameter depends on state. From the player it is true whenever the
			// native lParam is nonzero.
			this.m_State = state;
			this.m_parameter = parameter;
		}

		/// <summary>
		/// Gets state.
		/// </summary>
		public AudioState State 
		{
			get { return m_State;}
		}

		/// <summary>
		/// True if asynchronous event is recording; false if is stopping or opening.
		/// </summary>
		public bool Resume
		{
			get { return m_parameter; }
		}

		/// <summary>
		/// Gets parameter.
		/// </summary>
		public bool Parameter 
		{
			get { return m_parameter;}
		}
	}
}
