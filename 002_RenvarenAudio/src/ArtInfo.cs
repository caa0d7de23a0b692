namespace Renvaren.Audio
{
	#region ArtInfo
	/// <summary>
	/// Container class for artist info. 
	/// </summary>
	public class ArtInfo
	{
		/// <summary>
		/// Title.
		/// </summary>
		public string Title;
		/// <summary>
		/// Artist.
		/// </summary>
		public string Artist;
		/// <summary>
		/// Album.
		/// </summary>
		public string Album;
		/// <summary>
		/// Year.
		/// </summary>
		public string Year;
		/// <summary>
		/// Genre.
		/// </summary>
		public string Genre;
		/// <summary>
		/// Track.
		/// </summary>
		public string Track;
	}
	#endregion
}
