/*
 * Declares layouts that mirror native structures passed to the audio library. These are a wave
 * buffer header, the PCM wave format, the recorder open arguments, encoder and decoder property
 * blocks, and tables of function pointers for custom encoders, decoders and filters.
 */
using System;
using System.Runtime.InteropServices;

namespace Renvaren.Audio.Internal
{
	[StructLayout(LayoutKind.Sequential)]
	internal struct WaveHeader 
	{
		public IntPtr lpData;
		public uint dwBufferLength;
		public uint dwBytesRecorded;
		public IntPtr dwUser;
		public uint dwFlags;
		public uint dwLoops;
		public IntPtr lpNext;
		public IntPtr reserved;
	}

	[StructLayout(LayoutKind.Sequential)]
	internal struct WAVEFORMATEX 
	{
		public ushort  wFormatTag;
		public ushort  nChannels;
		public uint   nSamplesPerSec;
		public uint   nAvgBytesPerSec;
		public ushort  nBlockAlign;
		public ushort  wBitsPerSample;
		public ushort  cbSize;
	}
	
	[StructLayout(LayoutKind.Sequential)]
	internal struct SAudioRecOpen 
	{
		/// <summary>
		/// Default marshaling passes this bool as a 4-byte BOOL.
		/// </summary>
		public bool m_bResume;
		public IntPtr m_pFileName;
		public IntPtr m_pEncName;
		public IntPtr m_pEncProp;
	}

	internal struct CCustomEncoderPointers
	{
		public IntPtr fnOpen;
		public IntPtr fnEncodeFrame;
		public IntPtr fnSendMessage;
		public IntPtr fnGetProperties;
		public IntPtr fnFinalizeEncoding;
	}

	internal struct CCustomDecoderPointers
	{
		public IntPtr fnOpen;
		public IntPtr fnDecodeFrame;
		public IntPtr fnSendMessage;
		public IntPtr fnGetProperties;
		public IntPtr fnGetPosition;
		public IntPtr fnSetPosition;
	}

	internal struct CCustomFilterPointers
	{
		public IntPtr fnInit;
		public IntPtr fnApply;
	}

	[StructLayout(LayoutKind.Sequential)]
	internal struct AudioDecoderProp
	{
		public WAVEFORMATEX Wfx;
		public uint dwHdrBufferSize;
		public uint dwHdrBufferLength;
		public uint dwTotalTime;
	}

	[StructLayout(LayoutKind.Explicit)]
	internal struct AudioEncoderProp
	{
		[FieldOffset(0)]
		public WAVEFORMATEX Wfx;
		/// <summary>
		/// The WAVEFORMATEX fields add up to 18 bytes (2+2+4+4+2+2+2), so offset 18 places the
		/// quality byte directly after cbSize.
		/// </summary>
		[FieldOffset(18)]
		public byte cQuality;
	}
}
