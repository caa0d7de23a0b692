using System;

using Renvaren.Audio.Internal;

namespace Renvaren.Audio
{
	#region AudioDecoderRaf
	/// <summary>
	/// RAF audio decoder.
	/// </summary>
	public class AudioDecoderRaf : AudioDecoder
	{
		/// <summary>
		/// Initializes a new instance of the Renvaren.Audio.AudioDecoderRaf class.
		/// </summary>
		public AudioDecoderRaf()
		{
			IntPtr pDecoder = IntPtr.Zero;
		
			// The pointer starts as IntPtr.Zero and holds the native decoder handle after the
			// factory call.
			Renvaren.Audio.Imports.AudioDecoder.CreateRAFDecoder( ref pDecoder );
			this.IAudioDecoder = pDecoder;
		}
	}
	#endregion

}
