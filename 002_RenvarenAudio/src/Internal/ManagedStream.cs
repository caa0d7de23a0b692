/*
 * Presents a native IO stream handle as a .NET Stream. Reads and writes go through one reusable
 * scratch array, because the native calls take an array from index zero, and the caller's offset
 * is honored by copying. Seek, Position and Length forward to the native handle, with offsets cast
 * to int. Flush and SetLength do nothing. Dispose only drops its references to the handle and the
 * buffer.
 */
using System;
using System.IO;
using Renvaren.Audio.Imports;

using IOStreamAPI = Renvaren.Audio.Imports.IOStream;

namespace Renvaren.Audio.Internal
{
	internal class ManagedStream : Stream
	{
		public ManagedStream(IntPtr IOStream)
		{
			m_IOStream = IOStream;
		}

		private const int FILE_BEGIN           = 0;
		private const int FILE_CURRENT         = 1;
		private const int FILE_END             = 2;

		byte[] m_buffer = null;

		IntPtr m_IOStream = IntPtr.Zero;

		public override int Read(byte[] buffer, int offset, int count) 
		{
			if (buffer == null) {
				throw new ArgumentNullException("buffer", "The buffer parameter cannot be null.");
			}
			if (offset < 0) {
				throw new ArgumentOutOfRangeException("The offset parameter cannot be less than zero.\noffset = " + offset);
			}
			if (count < 0) {
				throw new ArgumentOutOfRangeException("The count parameter cannot be less than zero.\ncount = " + count);
			}
			if (count > buffer.Length - offset) {
				throw new ArgumentException("The count parameter exceeds the buffer's remaining length after offset.\ncount = " + count);
			}

			// The scratch array only grows: a larger request replaces it and a smaller one reuses
			// it, so a 4096-byte read followed by a 100-byte read keeps the 4096-byte array.
			if (m_buffer == null || m_buffer.Length < count)
			{
				m_buffer = null;
				m_buffer = new byte[count];
			}

			// The native side fills the scratch buffer from index 0, and the bytes it read are
			// copied to offset. The returned count may be below count.
			int bytesRead = IOStreamAPI.IOStream_Read(m_IOStream, m_buffer, count);
			Array.Copy(m_buffer, 0, buffer, offset, bytesRead);

			return bytesRead;
		}
    
		public override void Write(byte[] buffer, int offset, int count) 
		{
			if (buffer == null) {
				throw new ArgumentNullException("buffer", "The buffer parameter cannot be null.");
			}
			if (offset < 0) {
				throw new ArgumentOutOfRangeException("The offset parameter cannot be less than zero.\noffset = " + offset);
			}
			if (count < 0) {
				throw new ArgumentOutOfRangeException("The count parameter cannot be less than zero.\ncount = " + count);
			}
			if (count > buffer.Length - offset) {
				throw new ArgumentException("The count parameter exceeds the buffer's remaining length after offset.\ncount = " + count);
			}

			if (m_buffer == null || m_buffer.Length < count)
			{
				m_buffer = null;
				m_buffer = new byte[count];
			}

			// The caller's slice is copied to index 0 so the native write sees exactly count bytes
			// at the start of the array; for example, offset 10 and count 5 send buffer[10]
			// through buffer[14].
			Array.Copy(buffer, offset, m_buffer, 0, count);

			IOStreamAPI.IOStream_Write(m_IOStream, m_buffer, count);
		}

		public override long Seek(long offset, SeekOrigin origin) 
		{
			// Each SeekOrigin maps to the matching FILE_* origin, and an unknown origin falls back
			// to seeking from the beginning.
			switch (origin)
			{
				case SeekOrigin.Begin:   return IOStreamAPI.IOStream_Seek(m_IOStream, (int)offset, FILE_BEGIN);
				case SeekOrigin.Current: return IOStreamAPI.IOStream_Seek(m_IOStream, (int)offset, FILE_CURRENT);
				case SeekOrigin.End:     return IOStreamAPI.IOStream_Seek(m_IOStream, (int)offset, FILE_END);
				default :                return IOStreamAPI.IOStream_Seek(m_IOStream, (int)offset, FILE_BEGIN);
			}
		}

		public override void Flush() {}

		public override void SetLength(long value) {}

			
		public void Dispose()
		{
			Dispose(true);
		}

		protected override void Dispose(bool disposing)
		{
			m_buffer = null;
			m_IOStream = IntPtr.Zero;
			base.Dispose(disposing);
		}

		public override bool CanRead  {
			get { return true; }
		}

		public override bool CanSeek  {
			get { return true; }
		}

		public override bool CanWrite 
		{
			get { return true; }
		}

		public override long Length 
		{
			get { return IOStreamAPI.IOStream_GetDataSize(m_IOStream); }
		}

		public override long Position	
		{
			get	
			{ 
				return IOStreamAPI.IOStream_Tell(m_IOStream); 
			} 
  			set	
  			{ 
  				// Setting Position is a Seek from the start, so a value of 200 becomes a
  				// FILE_BEGIN seek to 200.
  				Seek(value, SeekOrigin.Begin);
			}
		}
	}
}
