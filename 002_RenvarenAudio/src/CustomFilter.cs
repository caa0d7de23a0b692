using System;
using System.Runtime.InteropServices;

namespace Renvaren.Audio
{
	#region CustomFilter
	/// <summary>
	/// Abstract class that implements a base for managed custom audio filters.
	/// </summary>
	public abstract class CustomFilter : AudioFilter, IAudioCustomFilter
	{
		private AudioFilterProperties m_properties;
		private IntPtr m_pIUnknown;

		/// <summary>
		/// Initializes a new instance of the Renvaren.Audio.CustomFilter class.
		/// </summary>
		/// <remarks>
		/// Call the base class' Renvaren.Audio.CustomFilter.CustomFilter constructor at the beginning of you constructor to set the groundwork for the new filter.
		/// <example>
		/// <code>
		/// public class MyFilter : CustomFilter
		///	{
		///		public MyFilter() : base() 
		///		{
		///		}
		///	}
		/// </code>
		/// </example>
		/// </remarks>
		protected CustomFilter() : base()
		{
			// A COM interface for this object, through which the native filter calls NInit and
			// NApply. Dispose releases the reference it holds.
			m_pIUnknown = Marshal.GetComInterfaceForObject(this,typeof (IAudioCustomFilter));

			IntPtr pFilter = IntPtr.Zero;
			Imports.AudioFilter.CreateCustomFilter( ref pFilter, m_pIUnknown);

			this.IAudioFilter = pFilter;
		}

		/// <summary>
		/// Releases the unmanaged resources allocated by the filter and optionally releases the managed resources.
		/// </summary>
		/// <param name="disposing">
		/// true to release both managed and unmanaged resources; false to release only unmanaged resources. 
		/// </param>
		protected override void Dispose(bool disposing)
		{
			// The base cleanup runs first, then the COM reference taken in the constructor is
			// released.
			base.Dispose (disposing);
			if (m_pIUnknown != IntPtr.Zero)
			{			
				Marshal.Release(m_pIUnknown);
			}
			m_pIUnknown = IntPtr.Zero;

		}

		#region IAudioCustomFilter Members

		int  Renvaren.Audio.IAudioCustomFilter.NInit (int averageBytesPerSecond,short blockAlign, short channels,int sampleRate, int bitsPerSample)
		{
			// Properties are stored before Init runs, so Properties already returns them inside
			// Init.
			m_properties = new AudioFilterProperties(averageBytesPerSecond,blockAlign,channels,sampleRate,bitsPerSample);
			// The bool result maps to 1 or 0 for native code.
			if (!this.Init(m_properties))
				return 0;

			return 1;
		}

		/// <summary>
		/// Inicalizes filter.
		/// </summary>
		/// <param name="prop">Current audio object properties.</param>
		/// <returns>True if succed.</returns>
		public abstract bool Init(AudioFilterProperties prop);

		int IAudioCustomFilter.NApply(byte[] buffer,ref int bytesRecorded)
		{
			// bytesRecorded comes in as the byte count to process and goes out as the count to
			// keep.
			if (!Apply(buffer,ref bytesRecorded))
				return 0;

			return 1;
		}

		/// <summary>
		/// Applies some filtering on a data with length bytesRecorded.
		/// </summary>
		/// <param name="buffer">Byte array with value to apply filter</param>
		/// <param name="bytesRecorded">In = Count of bytes to apply, Out = Count of bytes to save</param>
		/// <returns>True if succed.</returns>
		public virtual bool Apply(byte[] buffer,ref int bytesRecorded)
		{
			// Without an override, every buffer reports failure to native code.
			return false;
		}

		#endregion

		/// <summary>
		/// Audio filter properties.
		/// </summary>
		public AudioFilterProperties Properties
		{
			get { return m_properties; }
		}
	}
	#endregion
}
