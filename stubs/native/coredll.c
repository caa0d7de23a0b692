/* Stand-in for coredll.dll, the phone OS: the two calls MemoMe makes. Nothing is heard and no
 * window is minimized here. */
#include <string.h>
#include <stdint.h>

/* PlaySound(data, hMod, flags): TRUE for a RIFF/WAVE image, FALSE otherwise. */
int PlaySound(const unsigned char *data, void *hMod, int flags)
{
    (void)hMod; (void)flags;
    if (data == NULL)
        return 0;
    return memcmp(data, "RIFF", 4) == 0 && memcmp(data + 8, "WAVE", 4) == 0;
}

/* ShowWindow(hWnd, cmd): nonzero, as for a window that was shown. */
int ShowWindow(void *hWnd, int nCmdShow)
{
    (void)hWnd; (void)nCmdShow;
    return 1;
}
