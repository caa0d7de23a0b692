/* Stand-in for the maker's native audio engine: decoders and encoders.
 * WAV, OGG Vorbis and MP3 hand on to libsndfile through its virtual I/O on the stream.
 * SPX is Ogg Speex through libspeex and libogg.
 * RAF, the maker's own format, is here a plain container of this stand-in's choosing:
 *   "RAF1", uint16 channels, uint16 bits per sample, uint32 samples per second,
 *   uint32 data bytes (0 until finalized: then the data runs to the end), raw little-endian PCM. */
#include <stdlib.h>
#include <string.h>
#include <sndfile.h>
#include <ogg/ogg.h>
#include <speex/speex.h>
#include <speex/speex_header.h>
#include "audio.h"

static const char *g_kind_names[] = { "WAV", "RAF", "SPX", "OGG", "MP3", "Custom" };

static void set_pcm16(WaveFormat *f, int channels, int rate)
{
    f->wFormatTag = 1;
    f->nChannels = (uint16_t)channels;
    f->nSamplesPerSec = (uint32_t)rate;
    f->wBitsPerSample = 16;
    f->nBlockAlign = (uint16_t)(channels * 2);
    f->nAvgBytesPerSec = (uint32_t)(rate * channels * 2);
    f->cbSize = 0;
}

/* Sets the decoder's properties for a PCM length in frames. */
static void set_length(Decoder *d, int channels, int rate, int64_t frames)
{
    set_pcm16(&d->prop.Wfx, channels, rate);
    d->prop.dwHdrBufferSize = d->prop.Wfx.nAvgBytesPerSec / 10;
    d->prop.dwHdrBufferLength = (uint32_t)(frames * d->prop.Wfx.nBlockAlign);
    d->prop.dwTotalTime = rate ? (uint32_t)(frames * 1000 / rate) : 0;
}

/* ---- libsndfile virtual I/O over a stream ---- */
static sf_count_t vio_len(void *u) { return stream_size(u); }
static sf_count_t vio_seek(sf_count_t off, int whence, void *u) { return stream_seek(u, (int)off, whence); }
static sf_count_t vio_read(void *p, sf_count_t n, void *u) { int r = stream_read(u, p, (int)n); return r < 0 ? 0 : r; }
static sf_count_t vio_write(const void *p, sf_count_t n, void *u) { int r = stream_write(u, p, (int)n); return r < 0 ? 0 : r; }
static sf_count_t vio_tell(void *u) { return stream_tell(u); }
static SF_VIRTUAL_IO g_vio = { vio_len, vio_seek, vio_read, vio_write, vio_tell };

static int sf_major(int kind)
{
    return kind == KIND_OGG ? SF_FORMAT_OGG : kind == KIND_MP3 ? SF_FORMAT_MPEG : SF_FORMAT_WAV;
}

static int sfd_open(Decoder *d)
{
    SF_INFO info;
    SNDFILE *sf;
    memset(&info, 0, sizeof(info));
    sf = sf_open_virtual(&g_vio, SFM_READ, &info, d->stream);
    if (sf == NULL) {
        add_error("%s decoder: %s", d->name, sf_strerror(NULL));
        return 0;
    }
    if ((info.format & SF_FORMAT_TYPEMASK) != sf_major(d->kind)) {
        add_error("%s decoder: the data is in another format", d->name);
        sf_close(sf);
        return 0;
    }
    d->state = sf;
    set_length(d, info.channels, info.samplerate, info.frames);
    return 1;
}

static int sfd_read(Decoder *d, void *buf, int bytes)
{
    sf_count_t frames = sf_readf_short(d->state, buf, bytes / d->prop.Wfx.nBlockAlign);
    return (int)(frames * d->prop.Wfx.nBlockAlign);
}

static int sfd_seek(Decoder *d, uint32_t byte)
{
    return sf_seek(d->state, byte / d->prop.Wfx.nBlockAlign, SEEK_SET) >= 0;
}

static void sfd_close(Decoder *d)
{
    sf_close(d->state);
}

typedef struct {
    SNDFILE *sf;
} SfEncoder;

static int sfe_open(Encoder *e)
{
    SF_INFO info;
    SNDFILE *sf;
    memset(&info, 0, sizeof(info));
    info.channels = e->fmt.nChannels;
    info.samplerate = e->fmt.nSamplesPerSec;
    if (e->kind == KIND_OGG)
        info.format = SF_FORMAT_OGG | SF_FORMAT_VORBIS;
    else if (e->kind == KIND_MP3)
        info.format = SF_FORMAT_MPEG | SF_FORMAT_MPEG_LAYER_III;
    else
        info.format = SF_FORMAT_WAV | (e->fmt.wBitsPerSample == 8 ? SF_FORMAT_PCM_U8 : SF_FORMAT_PCM_16);
    if (e->fmt.wBitsPerSample != 16 && !(e->kind == KIND_WAV && e->fmt.wBitsPerSample == 8)) {
        add_error("%s encoder: %d bits per sample not supported", e->name, e->fmt.wBitsPerSample);
        return 0;
    }
    sf = sf_open_virtual(&g_vio, SFM_WRITE, &info, e->stream);
    if (sf == NULL) {
        add_error("%s encoder: %s", e->name, sf_strerror(NULL));
        return 0;
    }
    if (e->kind != KIND_WAV) {
        double q = e->quality / 10.0;
        sf_command(sf, SFC_SET_VBR_ENCODING_QUALITY, &q, sizeof(q));
    }
    e->state = sf;
    return 1;
}

static int sfe_encode(Encoder *e, const void *buf, int bytes)
{
    sf_count_t frames = bytes / e->fmt.nBlockAlign;
    if (e->fmt.wBitsPerSample == 8) {
        /* 8-bit PCM is unsigned: hand libsndfile 16-bit samples */
        int16_t *wide = malloc(bytes * 2 + 2);
        int i, ok;
        for (i = 0; i < bytes; i++)
            wide[i] = (int16_t)((((const uint8_t *)buf)[i] - 128) << 8);
        ok = sf_writef_short(e->state, wide, frames) == frames;
        free(wide);
        return ok;
    }
    return sf_writef_short(e->state, buf, frames) == frames;
}

static int sfe_finalize(Encoder *e)
{
    int ok = sf_close(e->state) == 0;
    e->state = NULL;
    return ok;
}

/* ---- RAF ---- */
typedef struct {
    int data_start;
    int data_bytes;
    int pos;
} RafState;

static int rafd_open(Decoder *d)
{
    uint8_t h[16];
    RafState *st;
    int channels, bits, rate, bytes;
    if (stream_read(d->stream, h, 16) != 16 || memcmp(h, "RAF1", 4) != 0) {
        add_error("RAF decoder: the data is not RAF");
        return 0;
    }
    channels = h[4] | h[5] << 8;
    bits = h[6] | h[7] << 8;
    rate = h[8] | h[9] << 8 | h[10] << 16 | h[11] << 24;
    bytes = h[12] | h[13] << 8 | h[14] << 16 | h[15] << 24;
    if (bits != 16 || channels < 1 || rate <= 0) {
        add_error("RAF decoder: unsupported format");
        return 0;
    }
    if (bytes == 0)
        bytes = stream_size(d->stream) - 16;
    st = calloc(1, sizeof(RafState));
    st->data_start = 16;
    st->data_bytes = bytes;
    d->state = st;
    set_length(d, channels, rate, bytes / (channels * 2));
    return 1;
}

static int rafd_read(Decoder *d, void *buf, int bytes)
{
    RafState *st = d->state;
    int n;
    if (bytes > st->data_bytes - st->pos)
        bytes = st->data_bytes - st->pos;
    n = stream_read(d->stream, buf, bytes);
    if (n > 0)
        st->pos += n;
    return n < 0 ? 0 : n;
}

static int rafd_seek(Decoder *d, uint32_t byte)
{
    RafState *st = d->state;
    if ((int)byte > st->data_bytes)
        byte = st->data_bytes;
    st->pos = (int)byte;
    return stream_seek(d->stream, st->data_start + st->pos, SEEK_SET) >= 0;
}

static void free_state(Decoder *d)
{
    free(d->state);
}

static void put32(uint8_t *p, uint32_t v)
{
    p[0] = v; p[1] = v >> 8; p[2] = v >> 16; p[3] = v >> 24;
}

static int rafe_open(Encoder *e)
{
    uint8_t h[16];
    if (e->fmt.wBitsPerSample != 16) {
        add_error("RAF encoder: %d bits per sample not supported", e->fmt.wBitsPerSample);
        return 0;
    }
    memcpy(h, "RAF1", 4);
    h[4] = e->fmt.nChannels; h[5] = 0;
    h[6] = 16; h[7] = 0;
    put32(h + 8, e->fmt.nSamplesPerSec);
    put32(h + 12, 0);
    e->state = calloc(1, sizeof(int));
    return stream_write(e->stream, h, 16) == 16;
}

static int rafe_encode(Encoder *e, const void *buf, int bytes)
{
    *(int *)e->state += bytes;
    return stream_write(e->stream, buf, bytes) == bytes;
}

static int rafe_finalize(Encoder *e)
{
    uint8_t n[4];
    int end = stream_tell(e->stream);
    put32(n, *(int *)e->state);
    stream_seek(e->stream, 12, SEEK_SET);
    stream_write(e->stream, n, 4);
    stream_seek(e->stream, end, SEEK_SET);
    free(e->state);
    e->state = NULL;
    return 1;
}

/* ---- SPX: Ogg Speex, decoded whole at open ---- */
typedef struct {
    int16_t *pcm;
    int bytes;
    int pos;
} PcmState;

static const SpeexMode *speex_mode_for(int rate)
{
    return speex_lib_get_mode(rate > 25000 ? SPEEX_MODEID_UWB : rate > 12500 ? SPEEX_MODEID_WB : SPEEX_MODEID_NB);
}

static int spxd_open(Decoder *d)
{
    ogg_sync_state oy;
    ogg_stream_state os;
    ogg_page og;
    ogg_packet op;
    SpeexBits bits;
    SpeexHeader *header = NULL;
    void *dec = NULL;
    PcmState *st = calloc(1, sizeof(PcmState));
    int packets = 0, frame_size = 0, cap = 0, eos = 0, stream_init = 0;
    int64_t total = -1;
    ogg_sync_init(&oy);
    speex_bits_init(&bits);
    while (!eos) {
        char *buf = ogg_sync_buffer(&oy, 4096);
        int n = stream_read(d->stream, buf, 4096);
        if (n <= 0)
            break;
        ogg_sync_wrote(&oy, n);
        while (ogg_sync_pageout(&oy, &og) == 1) {
            if (!stream_init) {
                ogg_stream_init(&os, ogg_page_serialno(&og));
                stream_init = 1;
            }
            ogg_stream_pagein(&os, &og);
            if (ogg_page_granulepos(&og) >= 0 && packets > 1)
                total = ogg_page_granulepos(&og);
            while (ogg_stream_packetout(&os, &op) == 1) {
                if (packets == 0) {
                    header = speex_packet_to_header((char *)op.packet, op.bytes);
                    if (header == NULL || header->mode < 0 || header->mode >= SPEEX_NB_MODES)
                        goto fail;
                    dec = speex_decoder_init(speex_lib_get_mode(header->mode));
                    speex_decoder_ctl(dec, SPEEX_GET_FRAME_SIZE, &frame_size);
                } else if (packets > 1) {
                    int f;
                    speex_bits_read_from(&bits, (char *)op.packet, op.bytes);
                    for (f = 0; f < (header->frames_per_packet > 0 ? header->frames_per_packet : 1); f++) {
                        if (st->bytes / 2 + frame_size > cap) {
                            cap = cap * 2 + frame_size * 16;
                            st->pcm = realloc(st->pcm, cap * 2);
                        }
                        if (speex_decode_int(dec, &bits, st->pcm + st->bytes / 2) != 0)
                            break;
                        st->bytes += frame_size * 2;
                    }
                }
                packets++;
                if (op.e_o_s)
                    eos = 1;
            }
        }
    }
    if (header == NULL)
        goto fail;
    if (total >= 0 && total * 2 < st->bytes)
        st->bytes = (int)total * 2;
    d->state = st;
    set_length(d, 1, header->rate, st->bytes / 2);
    speex_decoder_destroy(dec);
    speex_bits_destroy(&bits);
    speex_header_free(header);
    ogg_stream_clear(&os);
    ogg_sync_clear(&oy);
    return 1;
fail:
    add_error("SPX decoder: the data is not Ogg Speex");
    if (dec)
        speex_decoder_destroy(dec);
    speex_bits_destroy(&bits);
    if (stream_init)
        ogg_stream_clear(&os);
    ogg_sync_clear(&oy);
    free(st->pcm);
    free(st);
    return 0;
}

static int pcm_read(Decoder *d, void *buf, int bytes)
{
    PcmState *st = d->state;
    if (bytes > st->bytes - st->pos)
        bytes = st->bytes - st->pos;
    memcpy(buf, (char *)st->pcm + st->pos, bytes);
    st->pos += bytes;
    return bytes;
}

static int pcm_seek(Decoder *d, uint32_t byte)
{
    PcmState *st = d->state;
    st->pos = (int)byte > st->bytes ? st->bytes : (int)(byte & ~1u);
    return 1;
}

static void pcm_close(Decoder *d)
{
    PcmState *st = d->state;
    free(st->pcm);
    free(st);
}

typedef struct {
    ogg_stream_state os;
    SpeexBits bits;
    void *enc;
    int frame_size;
    int16_t *frame;
    int filled;
    int64_t granule;
    int64_t packetno;
} SpxEncoder;

static int spx_flush(Encoder *e, int force)
{
    SpxEncoder *st = e->state;
    ogg_page og;
    while (force ? ogg_stream_flush(&st->os, &og) : ogg_stream_pageout(&st->os, &og)) {
        if (stream_write(e->stream, og.header, og.header_len) != og.header_len
            || stream_write(e->stream, og.body, og.body_len) != og.body_len)
            return 0;
    }
    return 1;
}

static int spx_packet(Encoder *e, int eos)
{
    SpxEncoder *st = e->state;
    char out[2000];
    ogg_packet op;
    int n;
    speex_bits_insert_terminator(&st->bits);
    n = speex_bits_write(&st->bits, out, sizeof(out));
    speex_bits_reset(&st->bits);
    st->granule += st->frame_size;
    op.packet = (unsigned char *)out;
    op.bytes = n;
    op.b_o_s = 0;
    op.e_o_s = eos;
    op.granulepos = st->granule;
    op.packetno = st->packetno++;
    ogg_stream_packetin(&st->os, &op);
    return spx_flush(e, eos);
}

static int spxe_open(Encoder *e)
{
    SpxEncoder *st;
    SpeexHeader header;
    ogg_packet op;
    const char *vendor = "Renvaren.Audio stand-in";
    char comments[64];
    int len, quality = e->quality, rate = e->fmt.nSamplesPerSec;
    if (e->fmt.wBitsPerSample != 16 || e->fmt.nChannels != 1) {
        add_error("SPX encoder: only 16-bit mono is supported");
        return 0;
    }
    st = calloc(1, sizeof(SpxEncoder));
    e->state = st;
    ogg_stream_init(&st->os, rand());
    speex_bits_init(&st->bits);
    st->enc = speex_encoder_init(speex_mode_for(rate));
    speex_encoder_ctl(st->enc, SPEEX_SET_QUALITY, &quality);
    speex_encoder_ctl(st->enc, SPEEX_SET_SAMPLING_RATE, &rate);
    speex_encoder_ctl(st->enc, SPEEX_GET_FRAME_SIZE, &st->frame_size);
    st->frame = calloc(st->frame_size, sizeof(int16_t));
    speex_init_header(&header, rate, 1, speex_mode_for(rate));
    header.frames_per_packet = 1;
    op.packet = (unsigned char *)speex_header_to_packet(&header, &len);
    op.bytes = len;
    op.b_o_s = 1;
    op.e_o_s = 0;
    op.granulepos = 0;
    op.packetno = st->packetno++;
    ogg_stream_packetin(&st->os, &op);
    speex_header_free(op.packet);
    len = (int)strlen(vendor);
    memcpy(comments, &len, 4);
    memcpy(comments + 4, vendor, len);
    memset(comments + 4 + len, 0, 4);
    op.packet = (unsigned char *)comments;
    op.bytes = 8 + len;
    op.b_o_s = 0;
    op.packetno = st->packetno++;
    ogg_stream_packetin(&st->os, &op);
    return spx_flush(e, 1);
}

static int spxe_encode(Encoder *e, const void *buf, int bytes)
{
    SpxEncoder *st = e->state;
    const int16_t *in = buf;
    int samples = bytes / 2, i;
    for (i = 0; i < samples; i++) {
        st->frame[st->filled++] = in[i];
        if (st->filled == st->frame_size) {
            speex_encode_int(st->enc, st->frame, &st->bits);
            st->filled = 0;
            if (!spx_packet(e, 0))
                return 0;
        }
    }
    return 1;
}

static int spxe_finalize(Encoder *e)
{
    SpxEncoder *st = e->state;
    int ok, tail = st->filled;
    memset(st->frame + st->filled, 0, (st->frame_size - st->filled) * 2);
    speex_encode_int(st->enc, st->frame, &st->bits);
    /* the last packet's granule position says where the audio ends */
    st->granule -= st->frame_size - tail;
    ok = spx_packet(e, 1);
    speex_encoder_destroy(st->enc);
    speex_bits_destroy(&st->bits);
    ogg_stream_clear(&st->os);
    free(st->frame);
    free(st);
    e->state = NULL;
    return ok;
}

/* ---- messages the managed AudioEncoder sends ---- */
#define AEM_GETQUALITYCOUNT 1
#define AEM_FORMATSUPPORTED 2

static int codec_message(Encoder *e, int msg, int wParam, int lParam)
{
    int bits = wParam & 0xFFFF, channels = wParam >> 16, rate = lParam;
    if (msg == AEM_GETQUALITYCOUNT)
        return e->kind == KIND_WAV || e->kind == KIND_RAF ? 1 : 11;
    if (msg != AEM_FORMATSUPPORTED || rate <= 0 || channels < 1 || channels > 2)
        return 0;
    switch (e->kind) {
    case KIND_WAV: return bits == 8 || bits == 16;
    case KIND_SPX: return bits == 16 && channels == 1 && rate <= 48000;
    default: return bits == 16;
    }
}

/* ---- custom encoder: the managed callbacks ---- */
static int custom_open(Encoder *e)
{
    uint8_t prop[20];
    memcpy(prop, &e->fmt, sizeof(prop));
    void *format = NULL;
    prop[18] = (uint8_t)e->quality;
    if (!((int (*)(RIOStream *, void *))e->custom.fnOpen)(e->stream, prop))
        return 0;
    /* the encoder says which format it takes */
    ((void (*)(void **))e->custom.fnGetProperties)(&format);
    if (format)
        memcpy(&e->fmt, format, sizeof(WaveFormat));
    return 1;
}

static int custom_encode(Encoder *e, const void *buf, int bytes)
{
    WaveHeader hdr;
    memset(&hdr, 0, sizeof(hdr));
    hdr.lpData = (void *)buf;
    hdr.dwBufferLength = hdr.dwBytesRecorded = bytes;
    return ((int (*)(WaveHeader *))e->custom.fnEncodeFrame)(&hdr);
}

static int custom_finalize(Encoder *e)
{
    return ((int (*)(void))e->custom.fnFinalizeEncoding)();
}

static int custom_message(Encoder *e, int msg, int wParam, int lParam)
{
    return ((int (*)(int, int, int))e->custom.fnSendMessage)(msg, wParam, lParam);
}

/* ---- factories and calls ---- */
Decoder *decoder_create(int kind)
{
    Decoder *d = calloc(1, sizeof(Decoder));
    d->name = g_kind_names[kind];
    d->kind = kind;
    switch (kind) {
    case KIND_RAF: d->open = rafd_open; d->read = rafd_read; d->seek = rafd_seek; d->close = free_state; break;
    case KIND_SPX: d->open = spxd_open; d->read = pcm_read; d->seek = pcm_seek; d->close = pcm_close; break;
    default: d->open = sfd_open; d->read = sfd_read; d->seek = sfd_seek; d->close = sfd_close; break;
    }
    return d;
}

int decoder_open(Decoder *d, RIOStream *s)
{
    decoder_close(d);
    d->stream = s;
    if (s == NULL || !d->open(d)) {
        d->stream = NULL;
        return 0;
    }
    return 1;
}

void decoder_close(Decoder *d)
{
    if (d->stream)
        d->close(d);
    d->stream = NULL;
    d->state = NULL;
}

Encoder *encoder_create(int kind)
{
    Encoder *e = calloc(1, sizeof(Encoder));
    e->kind = kind;
    e->name = g_kind_names[kind];
    e->refs = 1;
    e->message = codec_message;
    switch (kind) {
    case KIND_RAF: e->open = rafe_open; e->encode = rafe_encode; e->finalize = rafe_finalize; break;
    case KIND_SPX: e->open = spxe_open; e->encode = spxe_encode; e->finalize = spxe_finalize; break;
    case KIND_CUSTOM: e->open = custom_open; e->encode = custom_encode; e->finalize = custom_finalize; e->message = custom_message; break;
    default: e->open = sfe_open; e->encode = sfe_encode; e->finalize = sfe_finalize; break;
    }
    return e;
}

int encoder_open(Encoder *e, RIOStream *s, const WaveFormat *fmt, int quality)
{
    e->stream = s;
    e->fmt = *fmt;
    e->quality = quality;
    if (fmt->nChannels < 1 || fmt->nSamplesPerSec == 0 || fmt->nBlockAlign == 0) {
        add_error("%s encoder: invalid format", e->name);
        e->stream = NULL;
        return 0;
    }
    if (!e->open(e)) {
        e->stream = NULL;
        return 0;
    }
    return 1;
}

int encoder_encode(Encoder *e, const void *buf, int bytes)
{
    if (e->stream == NULL) {
        add_error("%s encoder: not open", e->name);
        return 0;
    }
    if (!e->encode(e, buf, bytes)) {
        add_error("%s encoder: cannot encode", e->name);
        return 0;
    }
    return 1;
}

int encoder_finalize(Encoder *e)
{
    int ok;
    if (e->stream == NULL) {
        add_error("%s encoder: not open", e->name);
        return 0;
    }
    ok = e->finalize(e);
    e->stream = NULL;
    return ok;
}

#define CREATE_DECODER(name, kind) EXPORT int Create##name##Decoder(Decoder **p) { *p = decoder_create(kind); return 1; }
#define CREATE_ENCODER(name, kind) EXPORT int Create##name##Encoder(Encoder **p) { *p = encoder_create(kind); return 1; }
CREATE_DECODER(WAV, KIND_WAV)
CREATE_DECODER(RAF, KIND_RAF)
CREATE_DECODER(SPX, KIND_SPX)
CREATE_DECODER(OGG, KIND_OGG)
CREATE_DECODER(MP3, KIND_MP3)
CREATE_ENCODER(WAV, KIND_WAV)
CREATE_ENCODER(RAF, KIND_RAF)
CREATE_ENCODER(SPX, KIND_SPX)
CREATE_ENCODER(OGG, KIND_OGG)
CREATE_ENCODER(MP3, KIND_MP3)
CREATE_ENCODER(Custom, KIND_CUSTOM)

EXPORT void CustomEncoder_SetPointers(Encoder *e, CustomEncoderPointers *p)
{
    e->custom = *p;
}

EXPORT int IAudioDecoder_Open(Decoder *d, RIOStream *s, AudioDecoderProp *prop)
{
    if (!decoder_open(d, s))
        return 0;
    *prop = d->prop;
    return 1;
}

EXPORT void IAudioDecoder_GetProperties(Decoder *d, AudioDecoderProp **prop)
{
    *prop = d->stream ? &d->prop : NULL;
    if (d->stream == NULL)
        add_error("%s decoder: not open", d->name);
}

EXPORT int IAudioDecoder_Release(Decoder *d)
{
    decoder_close(d);
    free(d);
    return 1;
}

EXPORT int IAudioEncoder_Open(Encoder *e, RIOStream *s, const WaveFormat *prop)
{
    return encoder_open(e, s, prop, ENCODER_PROP_QUALITY(prop));
}

EXPORT int IAudioEncoder_EncodeFrame(Encoder *e, WaveHeader *hdr)
{
    return encoder_encode(e, hdr->lpData, hdr->dwBytesRecorded);
}

EXPORT int IAudioEncoder_SendMessage(Encoder *e, int msg, int wParam, int lParam)
{
    return e->message(e, msg, wParam, lParam);
}

EXPORT int IAudioEncoder_FinalizeEncoding(Encoder *e)
{
    return encoder_finalize(e);
}

EXPORT unsigned IAudioEncoder_Release(Encoder *e)
{
    unsigned refs = --e->refs;
    if (refs == 0)
        free(e);
    return refs;
}
