namespace Renvaren.Audio
{
	/// <summary>
	/// Window message values shared by the player and recorder.
	/// </summary>
	internal class Constants
	{
		/// <summary>
		/// First private window message; native command codes are posted as WM_USER + code.
		/// </summary>
		internal const int WM_USER = 1024;
	}
}
