using System;
using System.Collections;

namespace Renvaren.Audio
{
	#region AudioFilterCollection

	/// <summary>
	/// Collection of audio filters.
	/// </summary>
	public class AudioFilterCollection : CollectionBase 
	{
		/// <summary>
		/// Only library code creates a collection; each AudioPlayer holds its own and exposes it
		/// through Filters.
		/// </summary>
		internal AudioFilterCollection()
		{
		}

		/// <summary>
		/// Adds filter to collection.
		/// </summary>
		/// <param name="filter">
		/// Audio filter.
		/// </param>
		/// <returns>
		/// The position into which the new element was inserted.
		/// </returns>
		/// <remarks>
		/// Threads.<br/> 
		/// This method does not require the audio player to be open, and it can be called anytime from limited number of threads (those that created audio players).
		/// </remarks>
		public int Add(AudioFilter filter)
		{
			// Add rejects null before the list stores it, because the insert hook casts and uses
			// every item.
			if (filter==null)
			{
				throw new ArgumentNullException("Filter can't be null.");
			}
			// A filter may sit in only one collection at a time. Parent is set on insert and
			// cleared on remove, clear or replacement.
			if (filter.Parent!=null)
			{
				throw new ArgumentException("Filter can't be in more collections");
			}
			return this.List.Add(filter);
		}
		/// <summary>
		/// Inserts an item to the List at the specified position.
		/// </summary>
		/// <param name="index">The zero-based index at which Value should be inserted.</param>
		/// <param name="filter">The audio filter to insert.</param>
		/// <remarks>
		/// This method does not require the audio player to be open, and it can be called anytime from limited number of threads (those that created audio players).
		/// </remarks>
		public void Insert(int index, AudioFilter filter)
		{
			// As in Add, a filter may sit in only one collection at a time.
			if (filter!=null && filter.Parent!=null)
			{
				throw new ArgumentException("Filter can't be in more collections");
			}
			this.List.Insert(index,filter);
		}
		/// <summary>
		/// Removes the first occurrence of a specific object from the CollectionBase. 
		/// </summary>
		/// <param name="filter">
		/// The Object to remove from the CollectionBase.
		/// </param>
		/// <remarks>
		/// This method does not require the audio player to be open, and it can be called anytime from limited number of threads (those that created audio players).
		/// </remarks>
		public void Remove(AudioFilter filter)
		{
			this.List.Remove(filter);
		}
		/// <summary>
		/// Determines whether an element is in the collection.
		/// </summary>
		/// <param name="filter">The object to locate in the collection. </param>
		/// <returns>
		/// Returns true if Value is found in the List; otherwise, false. 
		/// </returns>
		/// <remarks>
		/// This method does not require the audio player to be open, and it can be called anytime from limited number of threads (those that created audio players).
		/// </remarks>
		public bool Contains(AudioFilter filter)
		{
			return this.List.Contains( filter );
		}
		/// <summary>
		/// Searches for the specified object and returns the zero-based index of the first occurrence within the entire collection. 
		/// </summary>
		/// <param name="filter">The object to locate in the List. The value can be null.</param>
		/// <returns>
		/// The zero-based index of the first occurrence of value within the entire List, if found; otherwise, -1.
		/// </returns>
		/// <remarks>
		/// This method does not require the audio player to be open, and it can be called anytime from limited number of threads (those that created audio players).
		/// </remarks>
		public int IndexOf(AudioFilter filter)
		{
			return this.List.IndexOf( filter );
		}
		/// <summary>
		/// Gets or sets the element at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index of the element to get or set.</param>
		/// <returns>
		/// The element at the specified index.
		/// </returns>
		public AudioFilter this[ int index ] 
		{
			get 
			{
				return ( AudioFilter )this.List[ index ];
			}
			set 
			{
				this.List[ index ] = value;
			}
		}

		/// <summary>
		/// Called when the player opens. Links the chain and returns the native head filter, or
		/// IntPtr.Zero when the collection is empty.
		/// </summary>
		internal IntPtr GetFirstFilter()
		{
			BuildChain();
			if (this.Count==0)
				return IntPtr.Zero;
			return this[0].IAudioFilter;
		}

		private void BuildChain()
		{
			if (this.Count>0)
			{
				// Filter i gets filter i+1 as its source. For filters A, B, C: A reads from B, B
				// reads from C, and the player is given A.
				for (int i=0; i<this.Count-1; i++)
				{
					Renvaren.Audio.Imports.AudioFilter.IAudioFilter_SetSrc(this[i].IAudioFilter, this[i+1].IAudioFilter );
				}
				// The last filter's source is cleared, so a link left over from an earlier order
				// does not survive.
				Renvaren.Audio.Imports.AudioFilter.IAudioFilter_SetSrc(this[this.Count-1].IAudioFilter, IntPtr.Zero );
			}
		}


		#region Container Events
		/// <summary>
		/// Performs additional custom processes after inserting a new element into the collection instance.
		/// </summary>
		/// <param name="index">The zero-based index at which to insert Value.</param>
		/// <param name="value">The new item.</param>
		protected override void OnInsertComplete(int index, Object value)
		{
			((AudioFilter)value).Parent = this;
			// A newly inserted filter starts unlinked. Links are set only by BuildChain when a
			// player opens. If this hook throws, CollectionBase removes the item again.
			Renvaren.Audio.Imports.AudioFilter.IAudioFilter_SetSrc(((AudioFilter)value).IAudioFilter, IntPtr.Zero );
			base.OnInsertComplete(index, value);
		}
		/// <summary>
		/// Performs additional custom processes after removing an element from the collection instance.
		/// </summary>
		/// <param name="index">The zero-based index at which value can be found.</param>
		/// <param name="value">The value of the element to remove from index.</param>
		protected override void OnRemoveComplete(int index, object value)
		{
			((AudioFilter)value).Parent = null;
			// A removed filter keeps no pointer into this chain.
			Renvaren.Audio.Imports.AudioFilter.IAudioFilter_SetSrc(((AudioFilter)value).IAudioFilter, IntPtr.Zero );
			base.OnRemoveComplete(index, value);
		}
		/// <summary>
		/// Performs additional custom processes after clearing the contents of the List.
		/// </summary>
		protected override void OnClear()
		{
			// OnClear runs before the list is emptied, so the items can still be enumerated here.
			foreach (AudioFilter filter in this) 
			{
				filter.Parent = null;
				Renvaren.Audio.Imports.AudioFilter.IAudioFilter_SetSrc(filter.IAudioFilter, IntPtr.Zero );
			}
			base.OnClear(); 
		}
		/// <summary>
		/// Performs additional custom processes when setting a value in the collection instance. 
		/// </summary>
		/// <param name="index">The zero-based index at which oldValue can be found.</param>
		/// <param name="oldValue">The value to replace with newValue.</param>
		/// <param name="newValue">The new value of the element at index.</param>
		protected override void OnSetComplete(int index, Object oldValue, Object newValue)
		{
			AudioFilter oldFilter = (AudioFilter) oldValue;
			AudioFilter newFilter = (AudioFilter) newValue;
			// Throwing here makes CollectionBase put the old value back in the slot.
			if (newFilter.Parent!=null)
			{
				throw new ArgumentException("Filter can't be in more collections");
			}
			// The old filter is released and the new one adopted. Both stay unlinked until the
			// chain is rebuilt on open.
			oldFilter.Parent = null;
			newFilter.Parent = this;
			Renvaren.Audio.Imports.AudioFilter.IAudioFilter_SetSrc(oldFilter.IAudioFilter, IntPtr.Zero );
			Renvaren.Audio.Imports.AudioFilter.IAudioFilter_SetSrc(newFilter.IAudioFilter, IntPtr.Zero );
			base.OnSetComplete(index, oldValue, newValue);
		}
		#endregion
	}
	#endregion
}
