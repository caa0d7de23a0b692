/*
 * Names playback and recording states, plus asynchronous operation kinds such as SetPosition and
 * PrepareFileSize.
 */
namespace Renvaren.Audio
{
	public enum AudioState
	{
		Unknown         = 0,
		Closed			= 1,
		Playing			= 2,
		Recording		= 3,
		Paused			= 4,
		Forwarding      = 5,
		Rewinding       = 6,
		Stopped			= 7,
		Opened			= 8,
		SetPosition		= 9,
		PrepareFileSize = 10
	}
}
