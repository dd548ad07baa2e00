/* Stand-in for the camera library "ICubeSDK" and its USB camera, which these machines lack: a simulated
 * camera, written from the declarations in src/ICubeApi.vb. It draws no window and touches no USB.
 * Build: gcc -shared -fPIC -pthread -o libICubeSDK.so ICubeSDK.c */
#include <pthread.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

enum { IC_SUCCESS = 0, IC_ERROR = 1, IC_IF_NOT_OPEN = -1, IC_WRONG_PARAM = -2, IC_ALREADY_DONE = -4,
       IC_NOT_IF_STARTED = -7, IC_D3D_INIT = -12 };
enum { DLL_VERSION = 0, API_VERSION = 1, IS_CLOSED = 0, IS_OPEN = 1, IS_STOPPED = 0, IS_STARTED = 1,
       CALLBACK_RAW = 0, CALLBACK_RGB = 1, EVENT_NEW_FRAME = 0, DISPLAY_NORMAL = 0, DISPLAY_RECT = 2,
       MODE_1280x1024 = 5, MODE_SKIP = 0, MODE_BIN = 1, BIN_SKIP_4TH_PIXEL = 2, ROI_STEP_SIZE = 4, AVI_DIB = 0,
       TRIG_SW_START = 0, TRIG_SW_DO = 1, TRIG_STOP = 3, TRIG_SW_START_2 = 4, TRIG_HW_START_2 = 5 };
enum { REG_BRIGHTNESS = 1, REG_CONTRAST = 2, REG_GAMMA = 3, REG_FLIPPED_V = 4, REG_FLIPPED_H = 5, REG_EXPOSURE_TIME = 7,
       REG_EXPOSURE_TARGET = 8, REG_RED = 9, REG_GREEN = 10, REG_BLUE = 11, REG_GAIN = 13, DEFAULT_GAMMA = 64 };
enum { SENSOR_W = 1280, SENSOR_H = 1024, ROI_MIN = 64, FPS = 25 };

typedef struct { int left, top, right, bottom; } DISP_PROPERTY;
typedef struct { int bEnabled, nXRes, nYRes, nXPos, nYPos; } ROI_PROPERTY;
typedef struct { int nXMin, nXMax, nYMin, nYMax; } ROI_RANGE_PROPERTY;
typedef struct { int bEnabled, bAuto, bOnePush, nDef, nMin, nMax; } PARAM_PROPERTY;
typedef struct { int bEnabled, bAuto, bOnePush; float nDef, nMin, nMax; } PARAM_PROPERTY_f;
typedef int (*MyCallback)(void *buf, int size, void *context);
typedef int (*MyCallbackEx)(int event, void *buf, int size, void *context);

/* The MODE_ constants in order; those that fit the sensor are the camera's modes. */
static const int mode_w[] = { 320, 640, 752, 800, 1024, 1280 }, mode_h[] = { 240, 480, 480, 600, 768, 1024 };

/* The camera's registers; REG_EXPOSURE_TIME holds the exposure in milliseconds. */
static struct reg { int type; PARAM_PROPERTY range; double value; int auto_on; } regs[] = {
    { REG_BRIGHTNESS, { 1, 0, 0, 0, 0, 255 } }, { REG_CONTRAST, { 1, 0, 0, 128, 0, 255 } },
    { REG_GAMMA, { 1, 0, 0, DEFAULT_GAMMA, 1, 255 } }, { REG_GAIN, { 1, 0, 0, 100, 25, 400 } },
    { REG_FLIPPED_H, { 1, 0, 0, 0, 0, 1 } }, { REG_FLIPPED_V, { 1, 0, 0, 0, 0, 1 } },
    { REG_EXPOSURE_TIME, { 1, 1, 1, 20, 1, 1000 } }, { REG_EXPOSURE_TARGET, { 1, 0, 0, 128, 16, 240 } },
    { REG_RED, { 1, 0, 0, 64, 0, 255 } }, { REG_GREEN, { 1, 0, 0, 64, 0, 255 } }, { REG_BLUE, { 1, 0, 0, 64, 0, 255 } },
};

static struct reg *reg(int type)
{
    for (size_t i = 0; i < sizeof regs / sizeof *regs; i++)
        if (regs[i].type == type) return &regs[i];
    return NULL;
}

static pthread_mutex_t mu = PTHREAD_MUTEX_INITIALIZER;
static pthread_t thread;
static struct {
    int inited, open, started;
    int handle, preview, callback;           /* kept from Start; nothing is drawn */
    int disp_mode; DISP_PROPERTY disp;
    ROI_PROPERTY roi, roi_on;                 /* the ROI kept, and the one in force since Start */
    int mode, binskip[2], trig, pending;
    MyCallback cb; MyCallbackEx cbex; int cb_mode, cbex_mode; void *cb_ctx, *cbex_ctx;
    int good, broken, frame_no;
    unsigned char *last; int last_w, last_h;  /* the newest frame, 8-bit grey */
    FILE *avi; int avi_w, avi_h, avi_frames;
} c;

/* Every call that takes the lock leaves through here. */
static int done(int r) { pthread_mutex_unlock(&mu); return r; }

static int check(int cam) { return cam != 0 ? IC_WRONG_PARAM : !c.open ? IC_IF_NOT_OPEN : IC_SUCCESS; }

#define ENTER(cam) do { pthread_mutex_lock(&mu); int r_ = check(cam); if (r_) return done(r_); } while (0)

int ICubeSDK_Init(void) { pthread_mutex_lock(&mu); c.inited = 1; return done(IC_SUCCESS); }

void ICubeSDK_GetVersion(int type, char *version)
{
    if (type == DLL_VERSION || type == API_VERSION) strcpy(version, type == DLL_VERSION ? "1.0.0.0" : "1.0");
}

static void frame_size(int *w, int *h)
{
    int shift = c.binskip[MODE_SKIP] + c.binskip[MODE_BIN];    /* only one of them is on */
    *w = (c.roi_on.bEnabled ? c.roi_on.nXRes : mode_w[c.mode]) >> shift;
    *h = (c.roi_on.bEnabled ? c.roi_on.nYRes : mode_h[c.mode]) >> shift;
}

/* A pattern that moves with the frame number, scaled by exposure and gain, raised by brightness and
 * mirrored as the registers say. */
static void render(unsigned char *g, int w, int h, int n)
{
    struct reg *e = reg(REG_EXPOSURE_TIME), *gain = reg(REG_GAIN);
    double scale = e->value / e->range.nDef * gain->value / gain->range.nDef;
    int fh = reg(REG_FLIPPED_H)->value != 0, fv = reg(REG_FLIPPED_V)->value != 0;
    unsigned char level[256];
    for (int i = 0; i < 256; i++) {
        double v = i * scale + reg(REG_BRIGHTNESS)->value;
        level[i] = v > 255 ? 255 : (unsigned char)v;
    }
    for (int y = 0; y < h; y++)
        for (int x = 0; x < w; x++) g[y * w + x] = level[(unsigned char)((fh ? w - 1 - x : x) + (fv ? h - 1 - y : y) + 2 * n)];
}

/* One step of the exposure towards REG_EXPOSURE_TARGET, from the mean level of the frame g. */
static void adjust(const unsigned char *g, int size)
{
    struct reg *e = reg(REG_EXPOSURE_TIME);
    double sum = 0;
    for (int i = 0; i < size; i++) sum += g[i];
    double v = sum > 0 ? e->value * reg(REG_EXPOSURE_TARGET)->value * size / sum : e->range.nMax;
    e->value = v < e->range.nMin ? e->range.nMin : v > e->range.nMax ? e->range.nMax : v;
}

static unsigned dib_size(int w, int h) { return (unsigned)((w * 3 + 3) & ~3) * h; }
static unsigned char *u16(unsigned char *p, unsigned v) { p[0] = v; p[1] = v >> 8; return p + 2; }
static unsigned char *u32(unsigned char *p, unsigned v) { return u16(u16(p, v), v >> 16); }
static unsigned char *fcc(unsigned char *p, const char *s) { memcpy(p, s, 4); return p + 4; }

/* BITMAPINFOHEADER of a 24-bit bottom-up DIB */
static unsigned char *bih(unsigned char *p, int w, int h)
{
    p = u16(u16(u32(u32(u32(p, 40), w), h), 1), 24);
    p = u32(u32(p, 0), dib_size(w, h));
    memset(p, 0, 16);
    return p + 16;
}

/* The grey frame as 24-bit DIB rows, bottom row first, each padded to 4 bytes. */
static int write_dib(FILE *f, const unsigned char *g, int w, int h)
{
    int row = dib_size(w, 1), ok = 1;
    unsigned char *line = calloc(row, 1);
    if (!line) return 0;
    for (int y = h - 1; y >= 0 && ok; y--) {
        for (int x = 0; x < w; x++) memset(line + 3 * x, g[y * w + x], 3);
        ok = fwrite(line, row, 1, f) == 1;
    }
    free(line);
    return ok;
}

static void *run(void *arg)
{
    unsigned char *rgb = NULL;
    (void)arg;
    for (;;) {
        usleep(1000000 / FPS);
        pthread_mutex_lock(&mu);
        if (!c.started) { pthread_mutex_unlock(&mu); break; }
        int sw = c.trig == TRIG_SW_START || c.trig == TRIG_SW_START_2, w, h;
        if (sw ? c.pending == 0 : c.trig != TRIG_STOP) { pthread_mutex_unlock(&mu); continue; }
        if (sw) c.pending--;
        frame_size(&w, &h);
        unsigned char *g = realloc(c.last, (size_t)w * h), *t = realloc(rgb, (size_t)w * h * 3);
        if (g) c.last = g;
        if (t) rgb = t;
        if (!g || !t) { c.broken++; pthread_mutex_unlock(&mu); continue; }
        render(g, w, h, c.frame_no++);
        if (reg(REG_EXPOSURE_TIME)->auto_on) adjust(g, w * h);
        c.last_w = w, c.last_h = h;
        c.good++;
        if (c.avi && w == c.avi_w && h == c.avi_h) {
            unsigned char head[8];
            u32(fcc(head, "00db"), dib_size(w, h));
            fwrite(head, sizeof head, 1, c.avi);
            write_dib(c.avi, g, w, h);
            c.avi_frames++;
        }
        MyCallback cb = c.callback ? c.cb : NULL;
        MyCallbackEx cbex = c.callback ? c.cbex : NULL;
        int cb_mode = c.cb_mode, cbex_mode = c.cbex_mode;
        void *cb_ctx = c.cb_ctx, *cbex_ctx = c.cbex_ctx;
        pthread_mutex_unlock(&mu);
        /* Only this thread writes the frame, so it stays whole while the callbacks read it. */
        if ((cb && cb_mode == CALLBACK_RGB) || (cbex && cbex_mode == CALLBACK_RGB))
            for (int i = 0; i < w * h; i++) memset(rgb + 3 * i, g[i], 3);
        if (cb) cb(cb_mode == CALLBACK_RGB ? rgb : g, w * h * (cb_mode == CALLBACK_RGB ? 3 : 1), cb_ctx);
        if (cbex) cbex(EVENT_NEW_FRAME, cbex_mode == CALLBACK_RGB ? rgb : g, w * h * (cbex_mode == CALLBACK_RGB ? 3 : 1), cbex_ctx);
    }
    free(rgb);
    return NULL;
}

int ICubeSDK_Open(int cam)
{
    pthread_mutex_lock(&mu);
    if (cam != 0) return done(IC_WRONG_PARAM);
    if (!c.inited) return done(IC_D3D_INIT);
    if (c.open) return done(IC_ALREADY_DONE);
    c.open = 1;
    c.disp_mode = DISPLAY_NORMAL, c.roi_on.bEnabled = 0, c.mode = MODE_1280x1024, c.trig = TRIG_STOP;
    c.binskip[MODE_SKIP] = c.binskip[MODE_BIN] = 0;
    c.cb = NULL, c.cbex = NULL;
    for (size_t i = 0; i < sizeof regs / sizeof *regs; i++) regs[i].value = regs[i].range.nDef, regs[i].auto_on = 0;
    return done(IC_SUCCESS);
}

static int stop(int cam, int close)
{
    ENTER(cam);
    int was = c.started;
    if (!was && !close) return done(IC_NOT_IF_STARTED);
    c.started = 0;
    if (close) c.open = 0;
    pthread_mutex_unlock(&mu);
    if (was) pthread_join(thread, NULL);
    return IC_SUCCESS;
}

int ICubeSDK_Close(int cam) { return stop(cam, 1); }
int ICubeSDK_Stop(int cam) { return stop(cam, 0); }

int ICubeSDK_IsOpen(int cam) { return cam == 0 && c.open ? IS_OPEN : IS_CLOSED; }
int ICubeSDK_IsOpenEx(int cam) { return ICubeSDK_IsOpen(cam); }

static int text(int cam, char *out, const char *s) { ENTER(cam); strcpy(out, s); return done(IC_SUCCESS); }
int ICubeSDK_GetName(int cam, char *name) { return text(cam, name, "SIM-1280"); }
int ICubeSDK_GetFWVersion(int cam, char *version) { return text(cam, version, "2.1"); }
int ICubeSDK_GetSerialNum(int cam, char *serial) { return text(cam, serial, "SC000417"); }

int ICubeSDK_SetCallback(int cam, int mode, MyCallback fn, void *context)
{
    ENTER(cam);
    if (mode != CALLBACK_RAW && mode != CALLBACK_RGB) return done(IC_WRONG_PARAM);
    c.cb = fn, c.cb_mode = mode, c.cb_ctx = context;
    return done(IC_SUCCESS);
}

int ICubeSDK_SetCallbackEx(int cam, int mode, MyCallbackEx fn, void *context)
{
    ENTER(cam);
    if (mode != CALLBACK_RAW && mode != CALLBACK_RGB) return done(IC_WRONG_PARAM);
    c.cbex = fn, c.cbex_mode = mode, c.cbex_ctx = context;
    return done(IC_SUCCESS);
}

int ICubeSDK_Start(int cam, int handle, int preview, int callback)
{
    ENTER(cam);
    if (c.started) return done(IC_ALREADY_DONE);
    c.handle = handle, c.preview = preview, c.callback = callback, c.roi_on = c.roi;
    c.good = c.broken = c.pending = 0;
    c.started = 1;
    if (pthread_create(&thread, NULL, run, NULL)) c.started = 0;
    return done(c.started ? IC_SUCCESS : IC_ERROR);
}

int ICubeSDK_IsStarted(int cam) { ENTER(cam); return done(c.started ? IS_STARTED : IS_STOPPED); }
int ICubeSDK_GetGoodFrames(int cam, int *frames) { ENTER(cam); *frames = c.good; return done(IC_SUCCESS); }
int ICubeSDK_GetBrokenFrames(int cam, int *frames) { ENTER(cam); *frames = c.broken; return done(IC_SUCCESS); }
int ICubeSDK_GetSize(int cam, int *w, int *h) { ENTER(cam); frame_size(w, h); return done(IC_SUCCESS); }

int ICubeSDK_SetDisplayMode(int cam, int mode, DISP_PROPERTY rect)
{
    ENTER(cam);
    if (mode < DISPLAY_NORMAL || mode > DISPLAY_RECT) return done(IC_WRONG_PARAM);
    if (mode == DISPLAY_RECT && (rect.right <= rect.left || rect.bottom <= rect.top)) return done(IC_WRONG_PARAM);
    c.disp_mode = mode, c.disp = rect;
    return done(IC_SUCCESS);
}

/* The ROI calls need no open camera. */
int ICubeSDK_SetResolution(int cam, ROI_PROPERTY *roi)
{
    if (cam != 0) return IC_WRONG_PARAM;
    if (roi->bEnabled && (roi->nXRes % ROI_STEP_SIZE || roi->nXPos % ROI_STEP_SIZE || roi->nYRes % 2 || roi->nYPos % 2
                          || roi->nXRes < ROI_MIN || roi->nYRes < ROI_MIN || roi->nXPos < 0 || roi->nYPos < 0
                          || roi->nXPos + roi->nXRes > SENSOR_W || roi->nYPos + roi->nYRes > SENSOR_H))
        return IC_WRONG_PARAM;
    pthread_mutex_lock(&mu);
    c.roi = *roi;
    return done(IC_SUCCESS);
}

int ICubeSDK_GetResolution(int cam, ROI_PROPERTY *roi)
{
    if (cam != 0) return IC_WRONG_PARAM;
    pthread_mutex_lock(&mu);
    *roi = c.roi;
    return done(IC_SUCCESS);
}

int ICubeSDK_GetResolutionRange(int cam, ROI_RANGE_PROPERTY *range)
{
    if (cam != 0) return IC_WRONG_PARAM;
    *range = (ROI_RANGE_PROPERTY){ ROI_MIN, SENSOR_W, ROI_MIN, SENSOR_H };
    return IC_SUCCESS;
}

int ICubeSDK_SetResolutionParam(int cam, int handle, int preview, int callback)
{
    ENTER(cam);
    if (!c.started) return done(IC_NOT_IF_STARTED);
    c.handle = handle, c.preview = preview, c.callback = callback, c.roi_on = c.roi;
    return done(IC_SUCCESS);
}

/* Fills at most *length entries of list (none when it is NULL) and gives back the count. */
static void give_list(int *length, int *list, int count)
{
    for (int i = 0; list && i < count && i < *length; i++) list[i] = i;
    *length = count;
}

int ICubeSDK_SetMode(int cam, int mode)
{
    ENTER(cam);
    if (mode < 0 || mode > MODE_1280x1024) return done(IC_WRONG_PARAM);
    c.mode = mode;
    return done(IC_SUCCESS);
}

int ICubeSDK_GetMode(int cam, int *mode) { ENTER(cam); *mode = c.mode; return done(IC_SUCCESS); }
int ICubeSDK_GetModeList(int cam, int *length, int *list) { ENTER(cam); give_list(length, list, MODE_1280x1024 + 1); return done(IC_SUCCESS); }

int ICubeSDK_SetBinSkip(int cam, int param, int mode)
{
    ENTER(cam);
    if ((mode != MODE_SKIP && mode != MODE_BIN) || param < 0 || param > BIN_SKIP_4TH_PIXEL) return done(IC_WRONG_PARAM);
    c.binskip[mode] = param;
    if (param) c.binskip[!mode] = 0;
    return done(IC_SUCCESS);
}

int ICubeSDK_GetBinSkip(int cam, int *param, int mode)
{
    ENTER(cam);
    if (mode != MODE_SKIP && mode != MODE_BIN) return done(IC_WRONG_PARAM);
    *param = c.binskip[mode];
    return done(IC_SUCCESS);
}

int ICubeSDK_GetBinSkipList(int cam, int mode, int *length, int *list)
{
    ENTER(cam);
    if (mode != MODE_SKIP && mode != MODE_BIN) return done(IC_WRONG_PARAM);
    give_list(length, list, BIN_SKIP_4TH_PIXEL + 1);
    return done(IC_SUCCESS);
}

int ICubeSDK_SaveToFile(int cam, char *name)
{
    ENTER(cam);
    if (!c.started) return done(IC_NOT_IF_STARTED);
    if (!name || !*name) return done(IC_WRONG_PARAM);
    FILE *f = c.last_w ? fopen(name, "wb") : NULL;
    if (!f) return done(IC_ERROR);
    unsigned char head[54] = { 'B', 'M' };
    bih(u32(u32(u32(head + 2, sizeof head + dib_size(c.last_w, c.last_h)), 0), sizeof head), c.last_w, c.last_h);
    int ok = fwrite(head, sizeof head, 1, f) == 1 && write_dib(f, c.last, c.last_w, c.last_h);
    ok = !fclose(f) && ok;
    return done(ok ? IC_SUCCESS : IC_ERROR);
}

/* Records the frames of the next seconds; the headers, which need the count, are written last. */
int ICubeSDK_SaveAvi(int cam, char *name, int mode, int seconds)
{
    enum { HEAD = 224 };
    unsigned char head[HEAD] = { 0 }, *p;
    ENTER(cam);
    if (!c.started) return done(IC_NOT_IF_STARTED);
    if (!name || !*name || mode != AVI_DIB || seconds < 1 || c.avi) return done(IC_WRONG_PARAM);
    FILE *f = fopen(name, "wb");
    if (!f) return done(IC_ERROR);
    frame_size(&c.avi_w, &c.avi_h);
    int w = c.avi_w, h = c.avi_h, ok = fwrite(head, HEAD, 1, f) == 1;
    c.avi = f, c.avi_frames = 0;
    pthread_mutex_unlock(&mu);
    sleep(seconds);
    pthread_mutex_lock(&mu);
    unsigned n = c.avi_frames, size = dib_size(w, h), movi = 4 + n * (8 + size);
    c.avi = NULL;
    pthread_mutex_unlock(&mu);
    p = u32(fcc(head, "idx1"), 16 * n);
    ok = ok && fwrite(head, p - head, 1, f) == 1;
    for (unsigned i = 0; i < n && ok; i++) {
        p = u32(u32(u32(fcc(head, "00db"), 0x10), 4 + i * (8 + size)), size);
        ok = fwrite(head, p - head, 1, f) == 1;
    }
    p = u32(fcc(head, "RIFF"), HEAD - 8 + movi - 4 + 8 + 16 * n);
    p = u32(fcc(fcc(p, "AVI "), "LIST"), 192);
    p = u32(fcc(fcc(p, "hdrl"), "avih"), 56);
    p = u32(u32(u32(u32(u32(p, 1000000 / FPS), size * FPS), 0), 0x10), n);        /* AVIF_HASINDEX */
    p = u32(u32(u32(u32(u32(p, 0), 1), size), w), h) + 16;
    p = fcc(u32(fcc(p, "LIST"), 116), "strl");
    p = u32(fcc(p, "strh"), 56);
    p = u32(u32(u32(u32(fcc(fcc(p, "vids"), "DIB "), 0), 0), 0), 1);
    p = u32(u32(u32(u32(u32(u32(p, FPS), 0), n), size), 0xFFFFFFFF), size);
    p = u16(u16(u16(u16(p, 0), 0), w), h);
    p = bih(u32(fcc(p, "strf"), 40), w, h);
    fcc(u32(fcc(p, "LIST"), movi), "movi");
    ok = ok && !fseek(f, 0, SEEK_SET) && fwrite(head, HEAD, 1, f) == 1;
    ok = !fclose(f) && ok;
    return ok ? IC_SUCCESS : IC_ERROR;
}

int ICubeSDK_SetTrigger(int cam, int mode)
{
    ENTER(cam);
    if (mode < TRIG_SW_START || mode > TRIG_HW_START_2) return done(IC_WRONG_PARAM);
    if (mode != TRIG_SW_DO) {
        c.trig = mode, c.pending = 0;
        return done(IC_SUCCESS);
    }
    if (!c.started) return done(IC_NOT_IF_STARTED);
    if (c.trig != TRIG_SW_START && c.trig != TRIG_SW_START_2) return done(IC_WRONG_PARAM);
    c.pending++;
    return done(IC_SUCCESS);
}

int ICubeSDK_GetTrigger(int cam, int *mode) { ENTER(cam); *mode = c.trig; return done(IC_SUCCESS); }

int ICubeSDK_SetCamParameter(int cam, int type, int value)
{
    ENTER(cam);
    struct reg *r = reg(type);
    if (!r || value < r->range.nMin || value > r->range.nMax) return done(IC_WRONG_PARAM);
    r->value = value;
    return done(IC_SUCCESS);
}

int ICubeSDK_GetCamParameter(int cam, int type, long long *value)
{
    ENTER(cam);
    struct reg *r = reg(type);
    if (!r) return done(IC_WRONG_PARAM);
    *value = (long long)(r->value + 0.5);
    return done(IC_SUCCESS);
}

int ICubeSDK_GetCamParameterRange(int cam, int type, PARAM_PROPERTY *range)
{
    ENTER(cam);
    struct reg *r = reg(type);
    if (!r) return done(IC_WRONG_PARAM);
    *range = r->range;
    return done(IC_SUCCESS);
}

int ICubeSDK_SetExposure(int cam, float ms)
{
    ENTER(cam);
    struct reg *e = reg(REG_EXPOSURE_TIME);
    if (ms < e->range.nMin || ms > e->range.nMax) return done(IC_WRONG_PARAM);
    e->value = ms;
    return done(IC_SUCCESS);
}

int ICubeSDK_GetExposure(int cam, float *ms) { ENTER(cam); *ms = (float)reg(REG_EXPOSURE_TIME)->value; return done(IC_SUCCESS); }

int ICubeSDK_GetExposureRange(int cam, PARAM_PROPERTY_f *range)
{
    ENTER(cam);
    PARAM_PROPERTY r = reg(REG_EXPOSURE_TIME)->range;
    *range = (PARAM_PROPERTY_f){ r.bEnabled, r.bAuto, r.bOnePush, r.nDef, r.nMin, r.nMax };
    return done(IC_SUCCESS);
}

int ICubeSDK_SetParamAuto(int cam, int type, int on)
{
    ENTER(cam);
    struct reg *r = reg(type);
    if (!r || !r->range.bAuto) return done(IC_WRONG_PARAM);
    r->auto_on = on != 0;
    return done(IC_SUCCESS);
}

int ICubeSDK_GetParamAuto(int cam, int type, int *on)
{
    ENTER(cam);
    struct reg *r = reg(type);
    if (!r) return done(IC_WRONG_PARAM);
    *on = r->auto_on;
    return done(IC_SUCCESS);
}

/* Only the exposure offers one push: one adjustment from a frame taken now. */
int ICubeSDK_SetParamOnePush(int cam, int type)
{
    int w, h;
    ENTER(cam);
    struct reg *r = reg(type);
    if (!r || !r->range.bOnePush) return done(IC_WRONG_PARAM);
    frame_size(&w, &h);
    unsigned char *g = malloc((size_t)w * h);
    if (!g) return done(IC_ERROR);
    render(g, w, h, c.frame_no);
    adjust(g, w * h);
    free(g);
    return done(IC_SUCCESS);
}

int ICubeSDK_SetParamAutoDef(int cam, int type)
{
    ENTER(cam);
    struct reg *r = reg(type);
    if (!r) return done(IC_WRONG_PARAM);
    r->value = r->range.nDef, r->auto_on = 0;
    return done(IC_SUCCESS);
}
