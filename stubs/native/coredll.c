/* Stand-in for coredll.dll, the phone OS: the two calls MemoMe makes. Nothing is heard and no
 * window is minimized here; when COREDLL_LOG names a file, each call is noted there as a line. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <stdint.h>
#include <pthread.h>
#include <unistd.h>

#define SND_ASYNC 0x1

static void note(const char *fmt, long a, long b)
{
    const char *name = getenv("COREDLL_LOG");
    FILE *log;
    if (name == NULL || *name == 0 || (log = fopen(name, "a")) == NULL)
        return;
    fprintf(log, fmt, a, b);
    fclose(log);
}

/* A sound that plays on after PlaySound returned (SND_ASYNC) reads the caller's image until its
 * play time is over or the next PlaySound stops it. */
typedef struct {
    const unsigned char *data;
    uint32_t size, sum, number, rate;
    int flags;
} Sound;

static pthread_mutex_t g_lock = PTHREAD_MUTEX_INITIALIZER;
static uint32_t g_playing; /* the number of the sound now playing */

static uint32_t checksum(const unsigned char *data, uint32_t size)
{
    uint32_t sum = 0, i;
    for (i = 0; i < size; i++)
        sum = sum * 31 + data[i];
    return sum;
}

/* Waits out the play time; when the image changed meanwhile, what was heard was garbled, and it is
 * noted as an image of size 0. */
static void *play(void *arg)
{
    Sound *s = arg;
    usleep(s->rate ? (useconds_t)((uint64_t)s->size * 1000000 / s->rate) : 0);
    pthread_mutex_lock(&g_lock);
    if (s->number == g_playing && checksum(s->data, s->size) != s->sum)
        note("PlaySound %ld %ld\n", 0, s->flags);
    pthread_mutex_unlock(&g_lock);
    free(s);
    return NULL;
}

/* PlaySound(data, hMod, flags): TRUE for a RIFF/WAVE image, FALSE otherwise; notes the image's
 * size from its RIFF header, and stops the sound that played before. */
int PlaySound(const unsigned char *data, void *hMod, int flags)
{
    uint32_t size, number;
    Sound *s;
    pthread_t thread;
    (void)hMod;
    pthread_mutex_lock(&g_lock);
    number = ++g_playing;
    pthread_mutex_unlock(&g_lock);
    if (data == NULL || memcmp(data, "RIFF", 4) != 0 || memcmp(data + 8, "WAVE", 4) != 0)
        return 0;
    memcpy(&size, data + 4, 4);
    note("PlaySound %ld %ld\n", (long)size + 8, flags);
    if ((flags & SND_ASYNC) && (s = malloc(sizeof(Sound))) != NULL) {
        s->data = data;
        s->size = size + 8;
        s->sum = checksum(data, s->size);
        s->number = number;
        memcpy(&s->rate, data + 28, 4); /* bytes a second, in the fmt chunk */
        s->flags = flags;
        if (pthread_create(&thread, NULL, play, s) == 0)
            pthread_detach(thread);
        else
            free(s);
    }
    return 1;
}

/* ShowWindow(hWnd, cmd): nonzero, as for a window that was shown. */
int ShowWindow(void *hWnd, int nCmdShow)
{
    (void)hWnd;
    note("ShowWindow %ld %ld\n", 0, nCmdShow);
    return 1;
}
