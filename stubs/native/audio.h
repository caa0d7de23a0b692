/* Stand-in for the maker's native audio engine (Renvaren.Audio.Native.dll, with its Ogg and MP3
 * parts): the entry points the managed library calls, with its structures as it lays them out.
 * Codecs hand on to libsndfile (WAV, OGG Vorbis, MP3) and libspeex with libogg (SPX); RAF is a
 * plain container of this stand-in's own. */
#ifndef RENVAREN_AUDIO_H
#define RENVAREN_AUDIO_H

#include <stdint.h>
#include <stdio.h>

#define EXPORT __attribute__((visibility("default")))

/* As Internal/AudioRecorderStructs.cs lays them out (natural alignment). */
typedef struct {
    void *lpData;
    uint32_t dwBufferLength, dwBytesRecorded;
    uintptr_t dwUser;
    uint32_t dwFlags, dwLoops;
    void *lpNext;
    uintptr_t reserved;
} WaveHeader;

typedef struct {
    uint16_t wFormatTag, nChannels;
    uint32_t nSamplesPerSec, nAvgBytesPerSec;
    uint16_t nBlockAlign, wBitsPerSample, cbSize;
} WaveFormat;

typedef struct {
    WaveFormat Wfx;
    uint32_t dwHdrBufferSize, dwHdrBufferLength, dwTotalTime;
} AudioDecoderProp;

/* AudioEncoderProp: WaveFormat with the quality byte at offset 18. */
#define ENCODER_PROP_QUALITY(p) (((const uint8_t *)(p))[18])

typedef struct {
    int32_t m_bResume;
    uint16_t *m_pFileName; /* BSTR */
    void *m_pEncName;
    void *m_pEncProp;
} SAudioRecOpen;

/* A stream: managed callbacks (RIOStream_Set*) or a file of the engine's own. */
typedef struct RIOStream {
    void *(*getHandle)(void);
    int (*tell)(void);
    void (*release)(void);
    int (*getDataSize)(void);
    void (*setDataSize)(int);
    int (*read2)(void *, int);
    int (*write)(void *, int);
    int (*seek)(int, int);
    int (*isEOF)(void);
    FILE *file;
} RIOStream;

int stream_read(RIOStream *s, void *buf, int size);
int stream_write(RIOStream *s, const void *buf, int size);
int stream_seek(RIOStream *s, int offset, int origin);
int stream_tell(RIOStream *s);
int stream_size(RIOStream *s);
void stream_truncate(RIOStream *s, int size);
RIOStream *stream_open_file(const char *name, const char *mode);
void stream_close_file(RIOStream *s);

void add_error(const char *fmt, ...);
void ResetErrors(void);

/* Decoders give 16-bit PCM at the rate and channels of the data. */
typedef struct Decoder Decoder;
struct Decoder {
    const char *name;
    int kind;
    int (*open)(Decoder *);
    int (*read)(Decoder *, void *buf, int bytes);
    int (*seek)(Decoder *, uint32_t byte);
    void (*close)(Decoder *);
    RIOStream *stream;
    AudioDecoderProp prop;
    void *state;
};

Decoder *decoder_create(int kind);
int decoder_open(Decoder *d, RIOStream *s);
void decoder_close(Decoder *d);

typedef struct {
    void *fnOpen, *fnEncodeFrame, *fnSendMessage, *fnGetProperties, *fnFinalizeEncoding;
} CustomEncoderPointers;

typedef struct Encoder Encoder;
struct Encoder {
    const char *name;
    int kind;
    int (*open)(Encoder *);
    int (*encode)(Encoder *, const void *buf, int bytes);
    int (*finalize)(Encoder *);
    int (*message)(Encoder *, int msg, int wParam, int lParam);
    RIOStream *stream;
    WaveFormat fmt;
    int quality;
    int refs;
    void *state;
    CustomEncoderPointers custom;
};

enum { KIND_WAV, KIND_RAF, KIND_SPX, KIND_OGG, KIND_MP3, KIND_CUSTOM };

Encoder *encoder_create(int kind);
int encoder_open(Encoder *e, RIOStream *s, const WaveFormat *fmt, int quality);
int encoder_encode(Encoder *e, const void *buf, int bytes);
int encoder_finalize(Encoder *e);

/* Filters run on 16-bit PCM, the head first, then its source and so on. */
typedef struct Filter Filter;
void filter_apply(Filter *head, const WaveFormat *fmt, void *buf, int *bytes);

/* Reads a WAV file's frames as 16-bit PCM at another rate and channel count. */
typedef struct Converter Converter;
Converter *converter_open(const char *name, int channels, int rate);
int converter_read(Converter *c, int16_t *out, int frames);
void converter_close(Converter *c);

#endif
