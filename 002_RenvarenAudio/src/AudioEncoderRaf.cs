using System;

using Renvaren.Audio.Internal;

namespace Renvaren.Audio
{
	#region AudioEncoderRaf
	/// <summary>
	/// RAF audio encoder.
	/// </summary>
	public class AudioEncoderRaf : AudioEncoder
	{
		/// <summary>
		/// Initializes a new instance of the Renvaren.Audio.AudioEncoderRaf class.
		/// </summary>
		public AudioEncoderRaf()
		{
			IntPtr pEncoder = IntPtr.Zero;

			// The pointer starts as IntPtr.Zero and holds the native encoder handle after the
			// factory call.
			Imports.AudioEncoder.CreateRAFEncoder( ref pEncoder );
			this.IAudioEncoder = pEncoder;
		}
	}
	#endregion
}
