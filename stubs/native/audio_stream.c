/* Stand-in for the maker's native audio engine: streams and error details. */
#include <stdarg.h>
#include <stdlib.h>
#include <string.h>
#include <pthread.h>
#include <unistd.h>
#include "audio.h"

/* ---- error details: at most 8 of 1024 characters, as AudioException reads them ---- */
#define MAX_ERRORS 8
static char g_errors[MAX_ERRORS][1000];
static int g_error_count;
static pthread_mutex_t g_error_lock = PTHREAD_MUTEX_INITIALIZER;

void add_error(const char *fmt, ...)
{
    va_list ap;
    pthread_mutex_lock(&g_error_lock);
    if (g_error_count == MAX_ERRORS) {
        memmove(g_errors[0], g_errors[1], sizeof(g_errors[0]) * (MAX_ERRORS - 1));
        g_error_count--;
    }
    va_start(ap, fmt);
    vsnprintf(g_errors[g_error_count++], sizeof(g_errors[0]), fmt, ap);
    va_end(ap);
    pthread_mutex_unlock(&g_error_lock);
}

EXPORT void GetErrorDetails(char *details)
{
    int i;
    details[0] = 0;
    pthread_mutex_lock(&g_error_lock);
    for (i = 0; i < g_error_count; i++) {
        strcat(details, ": ");
        strcat(details, g_errors[i]);
    }
    pthread_mutex_unlock(&g_error_lock);
}

EXPORT void ResetErrors(void)
{
    pthread_mutex_lock(&g_error_lock);
    g_error_count = 0;
    pthread_mutex_unlock(&g_error_lock);
}

/* ---- RIOStream: a stream whose operations managed code supplies ---- */
EXPORT int RIOStream_Create(RIOStream **pStream)
{
    *pStream = calloc(1, sizeof(RIOStream));
    return *pStream != NULL;
}

EXPORT int RIOStream_Release(RIOStream *s)
{
    free(s);
    return 1;
}

#define SETTER(name, field) \
    EXPORT int RIOStream_Set##name(RIOStream *s, void *fn) { *(void **)&s->field = fn; return 1; }
SETTER(GetHandle, getHandle)
SETTER(Tell, tell)
SETTER(Release, release)
SETTER(GetDataSize, getDataSize)
SETTER(SetDataSize, setDataSize)
SETTER(Read2, read2)
SETTER(Write, write)
SETTER(Seek, seek)
SETTER(IsEOF, isEOF)

/* Opens a file of the engine's own; the phone's "\" separators are taken as "/". */
RIOStream *stream_open_file(const char *name, const char *mode)
{
    char *path = strdup(name), *c;
    FILE *f;
    RIOStream *s;
    for (c = path; *c; c++)
        if (*c == '\\')
            *c = '/';
    f = fopen(path, mode);
    free(path);
    if (f == NULL) {
        add_error("cannot open file '%s'", name);
        return NULL;
    }
    s = calloc(1, sizeof(RIOStream));
    s->file = f;
    return s;
}

void stream_close_file(RIOStream *s)
{
    if (s == NULL)
        return;
    fclose(s->file);
    free(s);
}

int stream_read(RIOStream *s, void *buf, int size)
{
    if (s->file)
        return (int)fread(buf, 1, size, s->file);
    return s->read2 ? s->read2(buf, size) : -1;
}

int stream_write(RIOStream *s, const void *buf, int size)
{
    if (s->file)
        return (int)fwrite(buf, 1, size, s->file);
    return s->write ? s->write((void *)buf, size) : -1;
}

int stream_seek(RIOStream *s, int offset, int origin)
{
    if (s->file)
        return fseek(s->file, offset, origin) == 0 ? (int)ftell(s->file) : -1;
    return s->seek ? s->seek(offset, origin) : -1;
}

int stream_tell(RIOStream *s)
{
    if (s->file)
        return (int)ftell(s->file);
    return s->tell ? s->tell() : -1;
}

int stream_size(RIOStream *s)
{
    if (s->file) {
        long here = ftell(s->file), size;
        fseek(s->file, 0, SEEK_END);
        size = ftell(s->file);
        fseek(s->file, here, SEEK_SET);
        return (int)size;
    }
    return s->getDataSize ? s->getDataSize() : -1;
}

void stream_truncate(RIOStream *s, int size)
{
    if (s->file) {
        fflush(s->file);
        if (ftruncate(fileno(s->file), size) != 0)
            add_error("cannot truncate file");
    } else if (s->setDataSize) {
        s->setDataSize(size);
    }
    stream_seek(s, size, SEEK_SET);
}

/* ---- IOStream: calls into a stream, as ManagedStream makes them ---- */
EXPORT int IOStream_Read(RIOStream *s, void *buf, int size) { return stream_read(s, buf, size); }
EXPORT int IOStream_Write(RIOStream *s, const void *buf, int size) { return stream_write(s, buf, size); }
EXPORT int IOStream_Seek(RIOStream *s, int offset, int origin) { return stream_seek(s, offset, origin); }
EXPORT int IOStream_Tell(RIOStream *s) { return stream_tell(s); }
EXPORT int IOStream_GetDataSize(RIOStream *s) { return stream_size(s); }
