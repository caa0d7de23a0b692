using System.Runtime.InteropServices;
using Renvaren.Audio.Internal;

namespace Renvaren.Audio
{
	/// <summary>
	/// IAudioCustomFilter can be combined with all other filters. This filter can only manipulate the signal. 
	/// That means, it can eliminate noise, adjust a signal or boost parts of a signal. This example does 
    /// boost the signal. All audio input will simply double their volume.
	/// </summary>
	/// <example>
	/// class TestCustomFilter : IAudioCustomFilter
	/// {
	///		public int NInit(int averageBytesPerSecond, short blockAlign, short channels, int sampleRate, int bitsPerSample)
	///		{
	///			return 0;
	///		}
	/// 
	///		public int NApply(byte[] buffer, ref int bytesRecorded)
	///		{
	///			for (int idx = 0; idx < buffer.Length; idx++)
	///			{
	///				buffer[idx] = (byte)(buffer[idx] * 2);
	///			}
	///			return 0;
	///		}
	/// }
	/// </example>
	[ComVisible(true)]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[GuidAttribute("129F89A7-EEB3-443f-A1FD-1B199AD28491")]
	public interface IAudioCustomFilter
	{
		/// <summary>
		/// Receives the capture format; the parameters follow the WAVEFORMATEX fields.
		/// </summary>
		int NInit(int averageBytesPerSecond, short blockAlign, short channels, int sampleRate, int bitsPerSample);
		/// <summary>
		/// The engine hands buffers of 65536 bytes, of which bytesRecorded are audio. A size
		/// taken from the by-reference bytesRecorded cannot be marshaled by Mono on 64-bit. Both the
		/// bytes and bytesRecorded are marshaled back after the call.
		/// </summary>
		int NApply([MarshalAs(UnmanagedType.LPArray, SizeConst = 65536), In, Out] byte[] buffer, [In, Out] ref int bytesRecorded);
	}

}
