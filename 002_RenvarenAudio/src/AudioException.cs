using System;

namespace Renvaren.Audio
{
	#region AudioException
	/// <summary>
	/// The audio errors exception.
	/// </summary>
	public class AudioException : Exception 
	{
		/// <summary>
		/// Appends the native error details to the message, then clears the native error list. Each
		/// detail therefore appears in only one exception.
		/// </summary>
		internal AudioException(string message) : this(message, AudioException.GetDetails())
		{
		}

		/// <summary>
		/// Initializes a new instance of the Renvaren.Audio.AudioException class with a specified error message and details. 
		/// </summary>
		/// <param name="message">
		/// The detailed exception message.
		/// </param>
		/// <param name="details">
		/// Output results filled audio function specific details.
		/// </param>
		public AudioException(string message, string details) : base(message + details)
		{
		}

		#region Private members
		private const int MAX_ERRORS = 8;
		private static string GetDetails()
		{
			// The capacity allows 1024 characters for each of MAX_ERRORS errors: 8 × 1024 = 8192.
			System.Text.StringBuilder buffer = new System.Text.StringBuilder(MAX_ERRORS * 1024);
			Imports.Error.GetErrorDetails(buffer);
			Imports.Error.ResetErrors();
			return buffer.ToString();
		}
		#endregion

	}
	#endregion
}
