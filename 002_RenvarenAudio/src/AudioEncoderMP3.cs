using System;

using Renvaren.Audio.Internal;

namespace Renvaren.Audio
{
	#region AudioEncoderMP3
	/// <summary>
	/// MP3 audio encoder.
	/// </summary>
	public class AudioEncoderMP3 : AudioEncoder
	{
		/// <summary>
		/// Initializes a new instance of the Renvaren.Audio.AudioEncoderMP3 class.
		/// </summary>
		public AudioEncoderMP3()
		{
			try 
			{
				IntPtr pEncoder = IntPtr.Zero;
				// The MP3 entry point may be missing from the native library. The error is
				// rethrown with the library's MP3 message, and the original is kept as the inner
				// exception.
				Imports.AudioEncoder.CreateMP3Encoder( ref pEncoder );
				this.IAudioEncoder = pEncoder;
			}
			catch (MissingMethodException e) 
			{
				throw new MissingMethodException(Imports.Error.MP3ExceptionMessage, e);
			}
		}
	}
	#endregion
}
