/* Stand-in for coredll.dll, the phone OS: the two calls MemoMe makes. Nothing is heard and no
 * window is minimized here; when COREDLL_LOG names a file, each call is noted there as a line. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <stdint.h>

static void note(const char *fmt, long a, long b)
{
    const char *name = getenv("COREDLL_LOG");
    FILE *log;
    if (name == NULL || *name == 0 || (log = fopen(name, "a")) == NULL)
        return;
    fprintf(log, fmt, a, b);
    fclose(log);
}

/* PlaySound(data, hMod, flags): TRUE for a RIFF/WAVE image, FALSE otherwise; notes the image's
 * size from its RIFF header. */
int PlaySound(const unsigned char *data, void *hMod, int flags)
{
    uint32_t size;
    (void)hMod;
    if (data == NULL || memcmp(data, "RIFF", 4) != 0 || memcmp(data + 8, "WAVE", 4) != 0)
        return 0;
    memcpy(&size, data + 4, 4);
    note("PlaySound %ld %ld\n", (long)size + 8, flags);
    return 1;
}

/* ShowWindow(hWnd, cmd): nonzero, as for a window that was shown. */
int ShowWindow(void *hWnd, int nCmdShow)
{
    (void)hWnd;
    note("ShowWindow %ld %ld\n", 0, nCmdShow);
    return 1;
}
