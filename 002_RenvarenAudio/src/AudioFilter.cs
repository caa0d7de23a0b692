using System;

using AudioFilterAPI = Renvaren.Audio.Imports.AudioFilter;

namespace Renvaren.Audio
{
	#region AudioFilter
	/// <summary>
	/// Base of the audio filters. Each subclass creates its native filter and hands it over through IAudioFilter.
	/// </summary>
	public abstract class AudioFilter : IDisposable
	{
		private IntPtr m_pFilter = IntPtr.Zero;
		private AudioFilterCollection m_parent = null;

		/// <summary>
		/// Destructs an instance of the Renvaren.Audio.AudioFilter class.
		/// </summary>
		~AudioFilter()
		{
			Dispose(false);
		}

		/// <summary>
		/// Native filter pointer, set by the subclass that created it.
		/// </summary>
		protected internal IntPtr IAudioFilter
		{
			get { return m_pFilter; }
			set { m_pFilter = value; }
		}

		/// <summary>
		/// The collection that holds the filter, or null.
		/// </summary>
		public AudioFilterCollection Parent
		{
			get { return m_parent; }
			internal set { m_parent = value; }
		}

		/// <summary>
		/// Releases all resources used by the filter.
		/// </summary>
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Releases the native filter.
		/// </summary>
		protected virtual void Dispose(bool disposing)
		{
			if (m_pFilter != IntPtr.Zero)
			{
				AudioFilterAPI.IAudioFilter_Release(m_pFilter);
			}
			m_pFilter = IntPtr.Zero;
		}
	}
	#endregion
}
