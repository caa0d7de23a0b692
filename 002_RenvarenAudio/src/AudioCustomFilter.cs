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
		/// SizeParamIndex 1 sizes the array from bytesRecorded, so buffer holds that many bytes.
		/// Both the bytes and bytesRecorded are marshaled back after the call.
		/// </summary>
		int NApply([MarshalAs(UnmanagedType.LPArray, SizeParamIndex = 1), In, Out] byte[] buffer, [In, Out] ref int bytesRecorded);
	}
}
