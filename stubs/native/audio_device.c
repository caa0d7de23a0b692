/* Stand-in for the maker's native audio engine: player, recorder and filters, and the sound
 * device, which is not here. The speaker writes what it plays to the WAV file named by
 * RENVAREN_AUDIO_OUT (nothing when unset); the microphone reads the WAV file named by
 * RENVAREN_AUDIO_IN (silence when unset and after its end). Both go at real-time pace on a worker
 * thread, and each completed command is called back with its APCM_/ARCM_ code. */
#include <stdlib.h>
#include <string.h>
#include <pthread.h>
#include <time.h>
#include <sndfile.h>
#include "audio.h"

/* ---- buffer lengths in milliseconds, for every player and every recorder ---- */
static int g_player_buffer_ms = 500;
static int g_rec_buffer_ms = 500;

EXPORT int GetAudioPlayerBufferLength(void) { return g_player_buffer_ms; }
EXPORT void SetAudioPlayerBufferLength(int ms) { g_player_buffer_ms = ms < 100 ? 100 : ms; }
EXPORT int GetAudioRecBufferLength(void) { return g_rec_buffer_ms; }
EXPORT void SetAudioRecBufferLength(int ms) { g_rec_buffer_ms = ms < 100 ? 100 : ms; }

static int64_t now_us(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return (int64_t)ts.tv_sec * 1000000 + ts.tv_nsec / 1000;
}

static void sleep_until(int64_t t)
{
    int64_t d = t - now_us();
    if (d > 0) {
        struct timespec ts = { d / 1000000, (d % 1000000) * 1000 };
        nanosleep(&ts, NULL);
    }
}

/* Bytes of one device buffer: a fifth of the buffer length, whole blocks. */
static int frame_bytes(const WaveFormat *f, int buffer_ms)
{
    int bytes = (int)((int64_t)f->nAvgBytesPerSec * buffer_ms / 5000);
    bytes -= bytes % f->nBlockAlign;
    return bytes < f->nBlockAlign ? f->nBlockAlign : bytes;
}

/* ---- callbacks: notifications wait until a callback is set ---- */
typedef int (*Callback)(void *sender, int msg, int wParam, int lParam, int param);

typedef struct {
    pthread_mutex_t lock;
    Callback cb;
    int param;
    int pending[16][3];
    int npending;
} Notifier;

static void notify(Notifier *n, void *sender, int msg, int ok, int lParam)
{
    Callback cb;
    int param;
    pthread_mutex_lock(&n->lock);
    cb = n->cb;
    param = n->param;
    if (cb == NULL && n->npending < 16) {
        n->pending[n->npending][0] = msg;
        n->pending[n->npending][1] = ok;
        n->pending[n->npending++][2] = lParam;
    }
    pthread_mutex_unlock(&n->lock);
    if (cb)
        cb(sender, msg, ok, lParam, param);
}

static int set_callback(Notifier *n, void *sender, Callback cb, int param)
{
    int pending[16][3], count, i;
    pthread_mutex_lock(&n->lock);
    n->cb = cb;
    n->param = param;
    count = n->npending;
    memcpy(pending, n->pending, sizeof(pending));
    n->npending = 0;
    pthread_mutex_unlock(&n->lock);
    for (i = 0; cb && i < count; i++)
        cb(sender, pending[i][0], pending[i][1], pending[i][2], param);
    return 1;
}

/* ---- the worker thread of a player or recorder ---- */
typedef struct {
    pthread_mutex_t lock;
    pthread_cond_t cond;
    pthread_t thread;
    int started, quit;
    Notifier n;
} Worker;

static void worker_init(Worker *w)
{
    pthread_mutex_init(&w->lock, NULL);
    pthread_mutex_init(&w->n.lock, NULL);
    pthread_cond_init(&w->cond, NULL);
}

static void worker_start(Worker *w, void *(*run)(void *), void *arg)
{
    if (!w->started)
        pthread_create(&w->thread, NULL, run, arg);
    w->started = 1;
}

/* Asks the worker to end and waits for it: no callback comes after this. */
static void worker_stop(Worker *w)
{
    pthread_mutex_lock(&w->lock);
    w->quit = 1;
    pthread_cond_broadcast(&w->cond);
    pthread_mutex_unlock(&w->lock);
    if (w->started)
        pthread_join(w->thread, NULL);
}

/* ---- filters ---- */
#define AFM_GAIN_SETLEVEL 17
enum { FILTER_GAIN, FILTER_CUSTOM };

struct Filter {
    int kind;
    Filter *src;
    int level;
    void **com;  /* IAudioCustomFilter: IUnknown, then NInit and NApply */
    WaveFormat inited;
};

typedef int (*NInitFn)(void *self, int avgBytes, short blockAlign, short channels, int rate, int bits, int *ret);
typedef int (*NApplyFn)(void *self, uint8_t *buffer, int *bytes, int *ret);

EXPORT int CreateGainFilter(Filter **p)
{
    *p = calloc(1, sizeof(Filter));
    (*p)->kind = FILTER_GAIN;
    (*p)->level = 50;
    return 1;
}

EXPORT int CreateCustomFilter(Filter **p, void **managed)
{
    *p = calloc(1, sizeof(Filter));
    (*p)->kind = FILTER_CUSTOM;
    (*p)->com = managed;
    return managed != NULL;
}

EXPORT int IAudioFilter_SendMessage(Filter *f, int msg, uint32_t wParam, uint32_t lParam)
{
    (void)lParam;
    if (f->kind == FILTER_GAIN && msg == AFM_GAIN_SETLEVEL) {
        f->level = (int)wParam;
        return 1;
    }
    return 0;
}

EXPORT void IAudioFilter_SetSrc(Filter *f, Filter *src) { f->src = src; }

EXPORT int IAudioFilter_Release(Filter *f)
{
    free(f);
    return 0;
}

/* Gain: level 50 leaves the sound as it is, 0 silences it, 100 doubles it. */
static void gain(Filter *f, const WaveFormat *fmt, void *buf, int bytes)
{
    int i;
    if (fmt->wBitsPerSample == 16) {
        int16_t *s = buf;
        for (i = 0; i < bytes / 2; i++) {
            int v = s[i] * f->level / 50;
            s[i] = (int16_t)(v > 32767 ? 32767 : v < -32768 ? -32768 : v);
        }
    } else {
        uint8_t *s = buf;
        for (i = 0; i < bytes; i++) {
            int v = (s[i] - 128) * f->level / 50;
            s[i] = (uint8_t)((v > 127 ? 127 : v < -128 ? -128 : v) + 128);
        }
    }
}

/* NApply takes buffers of APPLY_BUFFER bytes: the audio goes in pieces, and what each piece
 * keeps is put back together. */
#define APPLY_BUFFER 65536

static void custom_apply(Filter *f, NApplyFn apply, uint8_t *buf, int *bytes)
{
    static __thread uint8_t piece[APPLY_BUFFER];
    int done, kept = 0;
    for (done = 0; done < *bytes; done += APPLY_BUFFER) {
        int given = *bytes - done > APPLY_BUFFER ? APPLY_BUFFER : *bytes - done, n = given, ret = 0;
        memcpy(piece, buf + done, n);
        apply(f->com, piece, &n, &ret);
        n = n < 0 ? 0 : n > given ? given : n;
        memmove(buf + kept, piece, n);
        kept += n;
    }
    *bytes = kept;
}

void filter_apply(Filter *head, const WaveFormat *fmt, void *buf, int *bytes)
{
    Filter *f;
    for (f = head; f; f = f->src) {
        if (f->kind == FILTER_GAIN) {
            gain(f, fmt, buf, *bytes);
            continue;
        }
        int ret = 0;
        void **vtbl = *(void ***)f->com;
        if (memcmp(&f->inited, fmt, sizeof(WaveFormat)) != 0) {
            ((NInitFn)vtbl[3])(f->com, fmt->nAvgBytesPerSec, fmt->nBlockAlign, fmt->nChannels,
                               fmt->nSamplesPerSec, fmt->wBitsPerSample, &ret);
            f->inited = *fmt;
        }
        custom_apply(f, (NApplyFn)vtbl[4], buf, bytes);
    }
}

/* ---- the device: speaker file and microphone file ---- */
static SNDFILE *speaker_open(const WaveFormat *fmt)
{
    const char *name = getenv("RENVAREN_AUDIO_OUT");
    SF_INFO info;
    SNDFILE *sf;
    if (name == NULL || *name == 0)
        return NULL;
    memset(&info, 0, sizeof(info));
    sf = sf_open(name, SFM_RDWR, &info);
    if (sf && info.channels == fmt->nChannels && info.samplerate == (int)fmt->nSamplesPerSec) {
        sf_seek(sf, 0, SEEK_END);
        return sf;
    }
    if (sf)
        sf_close(sf);
    memset(&info, 0, sizeof(info));
    info.channels = fmt->nChannels;
    info.samplerate = fmt->nSamplesPerSec;
    info.format = SF_FORMAT_WAV | SF_FORMAT_PCM_16;
    return sf_open(name, SFM_WRITE, &info);
}

struct Converter {
    int16_t *pcm;
    int64_t frames;
    int channels, rate, out_channels, out_rate;
    int64_t out_pos;
};

static Converter *converter_from(int16_t *pcm, int64_t frames, int channels, int rate, int out_channels, int out_rate)
{
    Converter *c = calloc(1, sizeof(Converter));
    c->pcm = pcm;
    c->frames = frames;
    c->channels = channels;
    c->rate = rate;
    c->out_channels = out_channels;
    c->out_rate = out_rate;
    return c;
}

Converter *converter_open(const char *name, int channels, int rate)
{
    SF_INFO info;
    SNDFILE *sf;
    int16_t *pcm;
    memset(&info, 0, sizeof(info));
    sf = sf_open(name, SFM_READ, &info);
    if (sf == NULL) {
        add_error("microphone: cannot read '%s': %s", name, sf_strerror(NULL));
        return NULL;
    }
    pcm = malloc((info.frames + 1) * info.channels * sizeof(int16_t));
    info.frames = sf_readf_short(sf, pcm, info.frames);
    sf_close(sf);
    return converter_from(pcm, info.frames, info.channels, info.samplerate, channels, rate);
}

/* Linear interpolation between source frames; channels are mixed down or copied up. */
int converter_read(Converter *c, int16_t *out, int frames)
{
    int i, ch;
    for (i = 0; i < frames; i++, c->out_pos++) {
        double t = (double)c->out_pos * c->rate / c->out_rate;
        int64_t k = (int64_t)t;
        double w = t - k;
        if (k >= c->frames)
            break;
        for (ch = 0; ch < c->out_channels; ch++) {
            double v = 0;
            int from = c->out_channels == c->channels ? ch : 0;
            int count = c->out_channels == c->channels ? 1 : c->channels;
            int j;
            for (j = from; j < from + count && j < c->channels; j++) {
                double a = c->pcm[k * c->channels + j];
                double b = k + 1 < c->frames ? c->pcm[(k + 1) * c->channels + j] : a;
                v += a + (b - a) * w;
            }
            out[i * c->out_channels + ch] = (int16_t)(v / count);
        }
    }
    return i;
}

void converter_close(Converter *c)
{
    if (c == NULL)
        return;
    free(c->pcm);
    free(c);
}

/* ---- player ---- */
#define APS_OPENED 0x1
#define APS_PLAYING 0x2
#define APS_PAUSED 0x4
#define APS_FORWARDING 0x6
#define APS_REWINDING 0x8
#define APS_MASK 0xE

enum { APCM_OPEN = 1, APCM_CLOSE, APCM_PLAY, APCM_PAUSE, APCM_STOP, APCM_FORWARD, APCM_REWIND, APCM_SETPOSITION };

typedef struct {
    Worker w;
    int async, state;
    Decoder *dec;
    RIOStream *file;
    Filter *filter;
    uint16_t volume;
    uint32_t pos;
    int64_t t0, played_us;
    SNDFILE *speaker;
} Player;

static void player_quiet(Player *p)
{
    if (p->speaker)
        sf_close(p->speaker);
    p->speaker = NULL;
}

static void player_rewind_to(Player *p, uint32_t pos)
{
    uint32_t length = p->dec->prop.dwHdrBufferLength;
    pos -= pos % p->dec->prop.Wfx.nBlockAlign;
    p->pos = pos > length ? length : pos;
    p->dec->seek(p->dec, p->pos);
}

static void *player_worker(void *arg)
{
    Player *p = arg;
    uint8_t *buf = NULL;
    pthread_mutex_lock(&p->w.lock);
    while (!p->w.quit) {
        int mode = p->state & APS_MASK, bytes, n, i;
        if (!(p->state & APS_OPENED) || mode == 0 || mode == APS_PAUSED) {
            player_quiet(p);
            pthread_cond_wait(&p->w.cond, &p->w.lock);
            continue;
        }
        bytes = frame_bytes(&p->dec->prop.Wfx, g_player_buffer_ms);
        buf = realloc(buf, bytes);
        if (mode == APS_FORWARDING || mode == APS_REWINDING) {
            /* fast moving: four buffers a buffer's time, nothing heard */
            int64_t step = (int64_t)bytes * 4;
            int64_t pos = mode == APS_FORWARDING ? (int64_t)p->pos + step : (int64_t)p->pos - step;
            player_rewind_to(p, pos < 0 ? 0 : (uint32_t)pos);
            n = bytes;
        } else {
            n = p->dec->read(p->dec, buf, bytes);
            if (n <= 0) {
                /* the end: stopped, back at the start */
                p->state = APS_OPENED;
                player_quiet(p);
                player_rewind_to(p, 0);
                pthread_mutex_unlock(&p->w.lock);
                notify(&p->w.n, p, APCM_STOP, 1, 0);
                pthread_mutex_lock(&p->w.lock);
                continue;
            }
            if (p->dec->prop.Wfx.wBitsPerSample == 16)
                for (i = 0; i < n / 2; i++)
                    ((int16_t *)buf)[i] = (int16_t)(((int16_t *)buf)[i] * p->volume / 0xFFFF);
            filter_apply(p->filter, &p->dec->prop.Wfx, buf, &n);
            if (p->speaker == NULL)
                p->speaker = speaker_open(&p->dec->prop.Wfx);
            if (p->speaker)
                sf_write_short(p->speaker, (int16_t *)buf, n / 2);
            p->pos += n;
        }
        p->played_us += (int64_t)bytes * 1000000 / p->dec->prop.Wfx.nAvgBytesPerSec;
        pthread_mutex_unlock(&p->w.lock);
        sleep_until(p->t0 + p->played_us);
        pthread_mutex_lock(&p->w.lock);
    }
    player_quiet(p);
    pthread_mutex_unlock(&p->w.lock);
    free(buf);
    return NULL;
}

EXPORT int IAudioPlayer_CreateAudioPlayer(Player **pp)
{
    Player *p = calloc(1, sizeof(Player));
    worker_init(&p->w);
    p->volume = 0xFFFF;
    *pp = p;
    return 1;
}

EXPORT int IAudioPlayer_Init(Player *p, int async)
{
    p->async = async;
    return 1;
}

EXPORT void IAudioPlayer_SetFilter(Player *p, Filter *f) { p->filter = f; }

EXPORT int IAudioPlayer_Open(Player *p, const char *fileName, RIOStream *stream, Decoder *dec)
{
    if (p->state & APS_OPENED) {
        add_error("player: already open");
        return 0;
    }
    if (fileName) {
        stream = p->file = stream_open_file(fileName, "rb");
        if (stream == NULL)
            return 0;
    }
    if (dec == NULL || !decoder_open(dec, stream)) {
        add_error("player: cannot open the audio");
        stream_close_file(p->file);
        p->file = NULL;
        return 0;
    }
    p->dec = dec;
    p->state = APS_OPENED;
    worker_start(&p->w, player_worker, p);
    notify(&p->w.n, p, APCM_OPEN, 1, 0);
    return 1;
}

/* Runs a command under the lock: changes the state and wakes the worker. */
static int player_command(Player *p, int msg, int need, int state)
{
    int ok;
    pthread_mutex_lock(&p->w.lock);
    ok = (p->state & APS_OPENED) && (need < 0 || need == (p->state & APS_MASK) || (need == APS_PLAYING && (p->state & APS_MASK) != 0));
    if (ok) {
        if (state == APS_PLAYING && (p->state & APS_MASK) != APS_PLAYING) {
            p->t0 = now_us();
            p->played_us = 0;
        }
        if (state == 0)
            player_rewind_to(p, 0);
        p->state = APS_OPENED | state;
        pthread_cond_broadcast(&p->w.cond);
    } else {
        add_error("player: command %d not possible in state %d", msg, p->state);
    }
    pthread_mutex_unlock(&p->w.lock);
    notify(&p->w.n, p, msg, ok, 0);
    return ok;
}

EXPORT int IAudioPlayer_Play(Player *p) { return player_command(p, APCM_PLAY, -1, APS_PLAYING); }
EXPORT int IAudioPlayer_Pause(Player *p) { return player_command(p, APCM_PAUSE, -1, APS_PAUSED); }
EXPORT int IAudioPlayer_Stop(Player *p) { return player_command(p, APCM_STOP, -1, 0); }

EXPORT int IAudioPlayer_Forward(Player *p, int start)
{
    return player_command(p, APCM_FORWARD, APS_PLAYING, start ? APS_FORWARDING : APS_PLAYING);
}

EXPORT int IAudioPlayer_Rewind(Player *p, int start)
{
    return player_command(p, APCM_REWIND, APS_PLAYING, start ? APS_REWINDING : APS_PLAYING);
}

EXPORT int IAudioPlayer_GetPosition(Player *p)
{
    int pos;
    pthread_mutex_lock(&p->w.lock);
    pos = (int)p->pos;
    pthread_mutex_unlock(&p->w.lock);
    return pos;
}

EXPORT int IAudioPlayer_SetPosition(Player *p, int pos)
{
    int ok;
    pthread_mutex_lock(&p->w.lock);
    ok = (p->state & APS_OPENED) && pos >= 0;
    if (ok)
        player_rewind_to(p, (uint32_t)pos);
    else
        add_error("player: cannot set position %d", pos);
    pthread_mutex_unlock(&p->w.lock);
    notify(&p->w.n, p, APCM_SETPOSITION, ok, 0);
    return ok;
}

EXPORT int IAudioPlayer_GetState(Player *p, int async)
{
    (void)async;
    return p->state;
}

EXPORT void IAudioPlayer_SetVolume(Player *p, uint16_t volume) { p->volume = volume; }

EXPORT int IAudioPlayer_SetCallback(Player *p, Callback cb, int param)
{
    return set_callback(&p->w.n, p, cb, param);
}

EXPORT int IAudioPlayer_Release(Player *p)
{
    worker_stop(&p->w);
    if (p->dec)
        decoder_close(p->dec);
    stream_close_file(p->file);
    if (p->state & APS_OPENED)
        notify(&p->w.n, p, APCM_CLOSE, 1, 0);
    free(p);
    return 0;
}

/* ---- recorder ---- */
#define ARS_OPENED 1
#define ARS_RECORDING 2
#define ARS_PAUSED 6

enum { ARCM_OPEN = 1, ARCM_CLOSE, ARCM_RECORD, ARCM_PAUSE, ARCM_PREPAREFILESIZE, ARCM_SETPOSITION };

typedef struct {
    Worker w;
    int async, state;
    Encoder *enc;
    RIOStream *stream, *file;
    WaveFormat fmt;
    Filter *filter;
    Converter *mic;
    uint64_t recorded;
    int64_t t0, captured_us, last_capture;
} Recorder;

/* One buffer from the microphone in the recording format, silence past its end; returns the
 * frames the microphone gave. */
static int capture(Recorder *r, uint8_t *buf, int bytes)
{
    int frames = bytes / r->fmt.nBlockAlign, got = 0, i;
    int16_t *pcm = calloc(frames * r->fmt.nChannels, sizeof(int16_t));
    if (r->mic)
        got = converter_read(r->mic, pcm, frames);
    if (r->fmt.wBitsPerSample == 16)
        memcpy(buf, pcm, bytes);
    else
        for (i = 0; i < frames * r->fmt.nChannels; i++)
            buf[i] = (uint8_t)((pcm[i] >> 8) + 128);
    free(pcm);
    return got;
}

static void *recorder_worker(void *arg)
{
    Recorder *r = arg;
    uint8_t *buf = NULL;
    pthread_mutex_lock(&r->w.lock);
    while (!r->w.quit) {
        int bytes, n;
        if ((r->state & ~ARS_OPENED) != ARS_RECORDING) {
            pthread_cond_wait(&r->w.cond, &r->w.lock);
            continue;
        }
        bytes = frame_bytes(&r->fmt, g_rec_buffer_ms);
        buf = realloc(buf, bytes);
        r->captured_us += (int64_t)bytes * 1000000 / r->fmt.nAvgBytesPerSec;
        pthread_mutex_unlock(&r->w.lock);
        sleep_until(r->t0 + r->captured_us);
        pthread_mutex_lock(&r->w.lock);
        if (r->w.quit || (r->state & ~ARS_OPENED) != ARS_RECORDING)
            continue;
        capture(r, buf, bytes);
        r->last_capture = now_us();
        n = bytes;
        filter_apply(r->filter, &r->fmt, buf, &n);
        if (encoder_encode(r->enc, buf, n))
            r->recorded += bytes;
    }
    pthread_mutex_unlock(&r->w.lock);
    free(buf);
    return NULL;
}

EXPORT int IAudioRec_CreateAudioRec(Recorder **pr)
{
    Recorder *r = calloc(1, sizeof(Recorder));
    worker_init(&r->w);
    *pr = r;
    return 1;
}

EXPORT void IAudioRec_SetFilter(Recorder *r, Filter *f) { r->filter = f; }

/* A BSTR (UTF-16) as UTF-8. */
static char *bstr_to_utf8(const uint16_t *s)
{
    size_t n = 0, i;
    char *out, *o;
    while (s[n])
        n++;
    out = o = malloc(n * 3 + 1);
    for (i = 0; i < n; i++) {
        uint32_t c = s[i];
        if (c >= 0xD800 && c < 0xDC00 && i + 1 < n) {
            c = 0x10000 + ((c - 0xD800) << 10) + (s[++i] - 0xDC00);
        }
        if (c < 0x80) *o++ = c;
        else if (c < 0x800) { *o++ = 0xC0 | c >> 6; *o++ = 0x80 | (c & 0x3F); }
        else if (c < 0x10000) { *o++ = 0xE0 | c >> 12; *o++ = 0x80 | ((c >> 6) & 0x3F); *o++ = 0x80 | (c & 0x3F); }
        else { *o++ = 0xF0 | c >> 18; *o++ = 0x80 | ((c >> 12) & 0x3F); *o++ = 0x80 | ((c >> 6) & 0x3F); *o++ = 0x80 | (c & 0x3F); }
    }
    *o = 0;
    return out;
}

/* The recording already in the stream, as PCM in the recording format, or NULL. */
static Converter *existing_recording(Recorder *r, RIOStream *s)
{
    Decoder *d;
    Converter *c = NULL;
    if (r->enc->kind == KIND_CUSTOM || stream_size(s) <= 0)
        return NULL;
    stream_seek(s, 0, SEEK_SET);
    d = decoder_create(r->enc->kind);
    if (decoder_open(d, s)) {
        int16_t *pcm = malloc(d->prop.dwHdrBufferLength + 2);
        int got = 0, n;
        while ((n = d->read(d, (uint8_t *)pcm + got, d->prop.dwHdrBufferLength - got > 65536 ? 65536 : d->prop.dwHdrBufferLength - got)) > 0)
            got += n;
        c = converter_from(pcm, got / d->prop.Wfx.nBlockAlign, d->prop.Wfx.nChannels, d->prop.Wfx.nSamplesPerSec,
                           r->fmt.nChannels, r->fmt.nSamplesPerSec);
        decoder_close(d);
    }
    ResetErrors();
    free(d);
    return c;
}

EXPORT int IAudioRec_Open(Recorder *r, SAudioRecOpen *open, RIOStream *stream, Encoder *enc, int async)
{
    Converter *before = NULL;
    const char *mic = getenv("RENVAREN_AUDIO_IN");
    if (r->state & ARS_OPENED) {
        add_error("recorder: already open");
        return 0;
    }
    r->enc = enc;
    r->async = async;
    memcpy(&r->fmt, open->m_pEncProp, sizeof(WaveFormat));
    if (r->fmt.wBitsPerSample != 8 && r->fmt.wBitsPerSample != 16) {
        add_error("recorder: %d bits per sample not supported", r->fmt.wBitsPerSample);
        return 0;
    }
    if (open->m_pFileName) {
        char *name = bstr_to_utf8(open->m_pFileName);
        if (open->m_bResume) {
            RIOStream *old = stream_open_file(name, "rb");
            if (old) {
                before = existing_recording(r, old);
                stream_close_file(old);
            }
            ResetErrors();
        }
        stream = r->file = stream_open_file(name, "w+b");
        free(name);
        if (stream == NULL)
            return 0;
    } else if (stream && open->m_bResume) {
        before = existing_recording(r, stream);
        stream_truncate(stream, 0);
    }
    r->stream = stream;
    if (enc == NULL || !encoder_open(enc, stream, &r->fmt, ENCODER_PROP_QUALITY(open->m_pEncProp))) {
        add_error("recorder: cannot open the encoder");
        converter_close(before);
        stream_close_file(r->file);
        r->file = NULL;
        return 0;
    }
    r->fmt = enc->fmt;
    if (before) {
        /* resume: what was recorded comes first again */
        int bytes = frame_bytes(&r->fmt, g_rec_buffer_ms), frames;
        uint8_t *buf = malloc(bytes);
        r->mic = before;
        while ((frames = capture(r, buf, bytes)) > 0) {
            encoder_encode(enc, buf, frames * r->fmt.nBlockAlign);
            r->recorded += frames * r->fmt.nBlockAlign;
        }
        r->mic = NULL;
        free(buf);
        converter_close(before);
    }
    if (mic && *mic)
        r->mic = converter_open(mic, r->fmt.nChannels, r->fmt.nSamplesPerSec);
    r->state = ARS_OPENED;
    worker_start(&r->w, recorder_worker, r);
    notify(&r->w.n, r, ARCM_OPEN, 1, open->m_bResume);
    return 1;
}

static int recorder_command(Recorder *r, int msg, int state)
{
    int ok;
    pthread_mutex_lock(&r->w.lock);
    ok = (r->state & ARS_OPENED) != 0;
    if (ok) {
        if (state == ARS_RECORDING && (r->state & ~ARS_OPENED) != ARS_RECORDING) {
            r->t0 = r->last_capture = now_us();
            r->captured_us = 0;
        }
        r->state = ARS_OPENED | state;
        pthread_cond_broadcast(&r->w.cond);
    } else {
        add_error("recorder: not open");
    }
    pthread_mutex_unlock(&r->w.lock);
    notify(&r->w.n, r, msg, ok, state == ARS_RECORDING);
    return ok;
}

EXPORT int IAudioRec_Record(Recorder *r) { return recorder_command(r, ARCM_RECORD, ARS_RECORDING); }
EXPORT int IAudioRec_Pause(Recorder *r) { return recorder_command(r, ARCM_PAUSE, ARS_PAUSED); }

/* New data always goes to the end, so a position is only acknowledged. */
EXPORT int IAudioRec_SetPosition(Recorder *r, uint32_t pos)
{
    (void)pos;
    notify(&r->w.n, r, ARCM_SETPOSITION, (r->state & ARS_OPENED) != 0, 0);
    return (r->state & ARS_OPENED) != 0;
}

EXPORT int IAudioRec_PrepareFileSize(Recorder *r, uint32_t size)
{
    (void)size;
    notify(&r->w.n, r, ARCM_PREPAREFILESIZE, (r->state & ARS_OPENED) != 0, 0);
    return (r->state & ARS_OPENED) != 0;
}

EXPORT uint32_t IAudioRec_GetLength(Recorder *r)
{
    return r->fmt.nAvgBytesPerSec ? (uint32_t)(r->recorded / r->fmt.nAvgBytesPerSec) : 0;
}

EXPORT uint32_t IAudioRec_GetFileSize(Recorder *r)
{
    int size;
    pthread_mutex_lock(&r->w.lock);
    size = r->stream ? stream_size(r->stream) : 0;
    pthread_mutex_unlock(&r->w.lock);
    return size < 0 ? 0 : (uint32_t)size;
}

EXPORT int IAudioRec_GetState(Recorder *r, int async)
{
    (void)async;
    return r->state;
}

/* How full the device buffer is: what the microphone gave since the last buffer was taken. */
EXPORT short IAudioRec_GetUtilization(Recorder *r)
{
    int64_t waiting;
    pthread_mutex_lock(&r->w.lock);
    waiting = (r->state & ~ARS_OPENED) == ARS_RECORDING ? now_us() - r->last_capture : 0;
    pthread_mutex_unlock(&r->w.lock);
    waiting = waiting * 100 / (g_rec_buffer_ms * 1000);
    return (short)(waiting > 100 ? 100 : waiting < 0 ? 0 : waiting);
}

EXPORT int IAudioRec_SetCallback(Recorder *r, Callback cb, int param)
{
    return set_callback(&r->w.n, r, cb, param);
}

EXPORT int IAudioRec_Release(Recorder *r)
{
    worker_stop(&r->w);
    if (r->enc && r->enc->stream)
        encoder_finalize(r->enc);
    stream_close_file(r->file);
    converter_close(r->mic);
    if (r->state & ARS_OPENED)
        notify(&r->w.n, r, ARCM_CLOSE, 1, 0);
    free(r);
    return 0;
}
