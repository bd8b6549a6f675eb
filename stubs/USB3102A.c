/*
 * Stand-in for the USB3102A card's driver DLL and for the card itself: no real card or driver can
 * be had here. It plays two cards in this process's memory, with the behaviour that the Declare
 * statements of src/ expect, and it is built into the output folder as both USB3102A.dll and
 * USB3102A_64.dll (two copies, each with its own state). On failure a call returns FALSE (0) and
 * sets errno to an ERROR_* value, which .NET hands on as Marshal.GetLastWin32Error().
 */
#include <errno.h>
#include <fcntl.h>
#include <math.h>
#include <stddef.h>
#include <stdint.h>
#include <stdio.h>
#include <string.h>
#include <sys/ioctl.h>
#include <sys/stat.h>
#include <sys/statvfs.h>
#include <time.h>
#include <unistd.h>

#define ERROR_NO_AVAILABLE_SAMPS ((int)0xE0000001)
#define ERROR_TASK_FAIL ((int)0xE0000002)
#define ERROR_RATE_OVER_RANGE ((int)0xE0000003)

/* The stand-in's own figures */
#define CARD_COUNT 2
#define USB_SPEED_HIGH 2
#define DLL_VERSION 0x01000000
#define DRIVER_VERSION 0x01000000
#define FIRMWARE_VERSION 0x00010000
#define SERIAL_NUM_BASE 31020000
#define POWER_MODE 0
#define CODE_COUNT 65536
#define CODE_MAX 32767
#define CODE_MIN (-32768)
#define RESOLUTION_BITS 16
#define TRIG_LVL_BITS 8
#define TIMER_BASE 80000000.0
#define AI_CHANNELS 16
#define AI_RANGES 4
#define AI_DEPTH 8192
#define AI_MAX_RATE 500000.0
#define AI_MIN_RATE 1.0
#define AO_CHANNELS 2
#define AO_RANGES 1
#define AO_DEPTH 8192
#define AO_MAX_RATE 1000000.0
#define AO_MIN_RATE 1.0
#define AO_MAX_VOLTS 10.0
#define CTR_CHANNELS 2
#define DIO_PORTS 2
#define DIO_LINES 8
#define DEFAULT_RATE 10000.0
#define DEFAULT_SAMPS 1024

static const double ai_max_volts[AI_RANGES] = { 10.0, 5.0, 2.0, 1.0 };

/* Values of the src/ constants that the stand-in acts on */
enum { MODE_ONE_DEMAND = 0, MODE_FINITE = 2, MODE_CONTINUOUS = 3 };
enum { SIGNAL_AI, SIGNAL_0V, SIGNAL_4D096V, SIGNAL_N4D096V, SIGNAL_AO0, SIGNAL_NAO0, SIGNAL_AO1, SIGNAL_NAO1 };
enum { PULSEDIR_FALLING, PULSEDIR_RISING, PULSEDIR_CHANGE };
enum { FILE_CREATE_NEW = 1, FILE_OPEN_ALWAYS = 4 };
enum { UNIT_NS, UNIT_D = 6, UNIT_AUTO };
enum { TASK_NONE, TASK_INIT, TASK_RUNNING };

/* The structures of src/, field for field */
typedef struct {
    uint32_t nChannel, nSampleRange, nRefGround, nReserved[3];
} AI_CH_PARAM;

typedef struct {
    uint32_t nSampChanCount;
    AI_CH_PARAM CHParam[AI_CHANNELS];
    uint32_t nSampleSignal, nReserved0, nReserved1, nSampleMode, nSampsPerChan;
    double fSampleRate;
    uint32_t nClockSource, bClockOutput, nReserved2, nReserved3;
    uint32_t bDTriggerEn, nDTriggerDir, bATriggerEn, nATriggerDir, nATrigChannel;
    float fTriggerLevel;
    uint32_t nTriggerSens, nDelaySamps, nReserved4[6];
} AI_PARAM;

typedef struct {
    uint32_t bChannelEn, nSampleRange, nReserved[4];
} AO_CH_PARAM;

typedef struct {
    AO_CH_PARAM CHParam[AO_CHANNELS];
    uint32_t nSampleMode, nSampsPerChan;
    double fSampleRate;
    uint32_t nClockSource, bClockOutput, bRegenModeEn, nReserved0;
    uint32_t bDTriggerEn, nDTriggerDir, nTriggerSens, nDelaySamps, nReserved[6];
} AO_PARAM;

typedef struct {
    uint32_t nPulseDir, bInitReset, bFullReset, nReserved[3];
} CTR_PARAM;

typedef struct {
    uint8_t bOutputEn[DIO_LINES];
    uint32_t nReserved[3];
} DIO_PARAM;

/* USB3102A_AI_MAIN_INFO and USB3102A_AO_MAIN_INFO */
typedef struct {
    uint32_t nChannelCount, nSampRangeCount, nSampGainCount, nCouplingCount, nImpedanceCount;
    uint32_t nDepthOfMemory, nSampResolution, nSampCodeCount, nTrigLvlResolution, nTrigLvlCodeCount;
    uint32_t nReserved[4];
} MAIN_INFO;

/* USB3102A_AI_SAMP_RATE_INFO, which the AO calls take too */
typedef struct {
    double fMaxRate, fMinRate, fTimerBase;
    uint32_t nDivideMode, nRateType, nReserved[2];
} RATE_INFO;

/* USB3102A_AI_STATUS and USB3102A_AO_STATUS */
typedef struct {
    uint32_t bTaskDone, bTriggered, nTaskState, nAvailSampsPerChan, nMaxAvailSampsPerChan, nBufSampsPerChan;
    uint64_t nSampsPerChanAcquired;
    uint32_t nHardFlowCnt, nSoftFlowCnt, nInitTaskCnt, nReleaseTaskCnt, nStartTaskCnt, nStopTaskCnt;
    uint32_t nTransRate, nReserved[5];
} STATUS;

/* USB3102A_AI_VOLT_RANGE_INFO and USB3102A_AO_VOLT_RANGE_INFO */
typedef struct {
    uint32_t nSampleRange, nReserved0;
    double fMaxVolt, fMinVolt, fAmplitude, fHalfOfAmp, fCodeWidth, fOffsetVolt, fOffsetCode;
    char strDesc[16];
    uint32_t nPolarity, nCodeCount;
    int32_t nMaxCode, nMinCode;
    uint32_t nReserved[4];
} RANGE_INFO;

/* The run of an AI or AO task */
typedef struct {
    int init, started, triggered;
    uint32_t samps;  /* AI: samples per channel read; AO: samples per channel buffered */
    uint64_t played; /* AO: samples per channel output */
    uint32_t nInit, nStart, nStop, nRelease;
} task;

typedef struct {
    int init, running;
    CTR_PARAM param;
    uint32_t count;
} counter;

typedef struct {
    int init;
    DIO_PARAM param;
    uint8_t out[DIO_LINES]; /* the level last written to each output line */
} port;

typedef struct {
    int open;
    uint32_t phys, user_pid;
    int32_t ai_caled, ao_caled;
    AI_PARAM ai_saved;
    AO_PARAM ao_saved;
    /* From here on, all is cleared when the card is opened. */
    task ai, ao;
    AI_PARAM ai_param;
    AO_PARAM ao_param;
    int16_t ao_out[AO_CHANNELS];  /* the present outputs */
    int16_t ao_last[AO_CHANNELS]; /* the last sample written to each output */
    counter ctr[CTR_CHANNELS];
    port dio[DIO_PORTS];
} card;

static card cards[CARD_COUNT];

static void ai_defaults(AI_PARAM *p)
{
    memset(p, 0, sizeof *p);
    p->nSampChanCount = 1;
    for (uint32_t i = 0; i < AI_CHANNELS; i++)
        p->CHParam[i].nChannel = i;
    p->nSampleMode = MODE_FINITE;
    p->nSampsPerChan = DEFAULT_SAMPS;
    p->fSampleRate = DEFAULT_RATE;
}

static void ao_defaults(AO_PARAM *p)
{
    memset(p, 0, sizeof *p);
    p->CHParam[0].bChannelEn = 1;
    p->nSampleMode = MODE_FINITE;
    p->nSampsPerChan = DEFAULT_SAMPS;
    p->fSampleRate = DEFAULT_RATE;
}

__attribute__((constructor)) static void cards_init(void)
{
    for (uint32_t i = 0; i < CARD_COUNT; i++) {
        cards[i].phys = i;
        ai_defaults(&cards[i].ai_saved);
        ao_defaults(&cards[i].ao_saved);
    }
}

static int fail(int err)
{
    errno = err;
    return 0;
}

/* The open card that a handle stands for, or NULL with errno set. */
static card *dev(void *h)
{
    for (int i = 0; i < CARD_COUNT; i++)
        if (h == &cards[i] && cards[i].open)
            return &cards[i];
    fail(ERROR_TASK_FAIL);
    return NULL;
}

#define CARD(h) card *c = dev(h); if (!c) return 0

/* ---- device ---- */

void *USB3102A_DEV_Create(uint32_t nDeviceIdx, int32_t bUsePhysIdx)
{
    for (uint32_t i = 0; i < CARD_COUNT; i++)
        if ((bUsePhysIdx ? cards[i].phys : i) == nDeviceIdx) {
            if (!cards[i].open)
                memset(&cards[i].ai, 0, sizeof(card) - offsetof(card, ai));
            cards[i].open = 1;
            return &cards[i];
        }
    fail(ERROR_TASK_FAIL);
    return NULL;
}

uint32_t USB3102A_DEV_GetCount(void)
{
    return CARD_COUNT;
}

int USB3102A_DEV_GetCurrentIdx(void *hDevice, uint32_t *pLgcIdx, uint32_t *pPhysIdx)
{
    CARD(hDevice);
    *pLgcIdx = (uint32_t)(c - cards);
    *pPhysIdx = c->phys;
    return 1;
}

int USB3102A_DEV_GetSpeed(void *hDevice, uint32_t *pSpeed)
{
    CARD(hDevice);
    *pSpeed = USB_SPEED_HIGH;
    return 1;
}

int USB3102A_DEV_Release(void *hDevice)
{
    CARD(hDevice);
    c->open = 0;
    return 1;
}

/* ---- ranges, codes and scaling ---- */

/* A bipolar range of +/-max volts. */
static RANGE_INFO range_info(uint32_t range, double max)
{
    RANGE_INFO r = { .nSampleRange = range, .fMaxVolt = max, .fMinVolt = -max, .fAmplitude = 2 * max,
                     .fHalfOfAmp = max, .fCodeWidth = 2 * max / CODE_COUNT, .nCodeCount = CODE_COUNT,
                     .nMaxCode = CODE_MAX, .nMinCode = CODE_MIN };
    snprintf(r.strDesc, sizeof r.strDesc, "+/-%dV", (int)max);
    return r;
}

static int16_t volt_code(const RANGE_INFO *r, double volt)
{
    double code = round((volt - r->fOffsetVolt) / r->fCodeWidth + r->fOffsetCode);
    return (int16_t)(code > r->nMaxCode ? r->nMaxCode : code < r->nMinCode ? r->nMinCode : code);
}

static double code_volt(const RANGE_INFO *r, int16_t code)
{
    return (code - r->fOffsetCode) * r->fCodeWidth + r->fOffsetVolt;
}

/* Scales n samples between volts and codes, in the direction that to_volts tells. */
static int scale(const RANGE_INFO *r, double *volts, int16_t *codes, uint32_t n, uint32_t *pScaled, int to_volts)
{
    for (uint32_t i = 0; i < n; i++) {
        if (to_volts)
            volts[i] = code_volt(r, codes[i]);
        else
            codes[i] = volt_code(r, volts[i]);
    }
    *pScaled = n;
    return 1;
}

static void main_info(MAIN_INFO *m, uint32_t channels, uint32_t ranges, uint32_t depth)
{
    memset(m, 0, sizeof *m);
    m->nChannelCount = channels;
    m->nSampRangeCount = ranges;
    m->nSampGainCount = m->nCouplingCount = m->nImpedanceCount = 1;
    m->nDepthOfMemory = depth;
    m->nSampResolution = RESOLUTION_BITS;
    m->nSampCodeCount = CODE_COUNT;
    m->nTrigLvlResolution = TRIG_LVL_BITS;
    m->nTrigLvlCodeCount = 1 << TRIG_LVL_BITS;
}

static void rate_info(RATE_INFO *r, double max, double min)
{
    memset(r, 0, sizeof *r);
    r->fMaxRate = max;
    r->fMinRate = min;
    r->fTimerBase = TIMER_BASE;
}

/* ---- what AI and AO tasks share ---- */

/* Checks one parameter field; with fix set, puts a bad field to the given value instead. */
#define CHECK(ok, field, value) \
    if (!(ok)) { if (!fix) return ERROR_TASK_FAIL; field = value; }

static int check_rate(double *rate, double min, double max, int fix)
{
    if (*rate >= min && *rate <= max)
        return 0;
    if (!fix)
        return ERROR_RATE_OVER_RANGE;
    *rate = *rate < min ? min : max;
    return 0;
}

static int task_init(task *t, int err)
{
    if (err)
        return fail(err);
    t->init = 1;
    t->started = t->triggered = 0;
    t->samps = 0;
    t->played = 0;
    t->nInit++;
    return 1;
}

static int task_start(task *t, int trigger_en)
{
    if (!t->init)
        return fail(ERROR_TASK_FAIL);
    t->started = 1;
    t->triggered = !trigger_en;
    t->nStart++;
    return 1;
}

static int task_trigger(task *t)
{
    if (!t->started)
        return fail(ERROR_TASK_FAIL);
    t->triggered = 1;
    return 1;
}

static int task_done(const task *t, uint32_t mode)
{
    return t->triggered && mode == MODE_FINITE;
}

static int task_wait(const task *t, uint32_t mode)
{
    return task_done(t, mode) ? 1 : fail(ERROR_TASK_FAIL);
}

static int task_end(task *t, int release)
{
    if (!t->init)
        return fail(ERROR_TASK_FAIL);
    t->started = t->triggered = 0;
    if (release) {
        t->init = 0;
        t->nRelease++;
    } else {
        t->nStop++;
    }
    return 1;
}

static int task_status(const task *t, uint32_t mode, uint32_t avail, uint32_t buf, uint64_t acquired, STATUS *s)
{
    memset(s, 0, sizeof *s);
    s->bTaskDone = task_done(t, mode);
    s->bTriggered = t->triggered;
    s->nTaskState = t->started ? TASK_RUNNING : t->init ? TASK_INIT : TASK_NONE;
    s->nAvailSampsPerChan = avail;
    s->nMaxAvailSampsPerChan = s->nBufSampsPerChan = buf;
    s->nSampsPerChanAcquired = acquired;
    s->nInitTaskCnt = t->nInit;
    s->nReleaseTaskCnt = t->nRelease;
    s->nStartTaskCnt = t->nStart;
    s->nStopTaskCnt = t->nStop;
    return 1;
}

/* ---- analog input ---- */

static int ai_check(AI_PARAM *p, int fix)
{
    CHECK(p->nSampChanCount >= 1 && p->nSampChanCount <= AI_CHANNELS, p->nSampChanCount,
          p->nSampChanCount ? AI_CHANNELS : 1);
    for (uint32_t i = 0; i < p->nSampChanCount; i++) {
        CHECK(p->CHParam[i].nChannel < AI_CHANNELS, p->CHParam[i].nChannel, AI_CHANNELS - 1);
        CHECK(p->CHParam[i].nSampleRange < AI_RANGES, p->CHParam[i].nSampleRange, 0);
    }
    CHECK(p->nSampleSignal <= SIGNAL_NAO1, p->nSampleSignal, SIGNAL_AI);
    CHECK(p->nSampleMode == MODE_ONE_DEMAND || p->nSampleMode == MODE_FINITE || p->nSampleMode == MODE_CONTINUOUS,
          p->nSampleMode, MODE_FINITE);
    CHECK(p->nSampleMode < MODE_FINITE || p->nSampsPerChan >= 1, p->nSampsPerChan, 1);
    return p->nSampleMode == MODE_ONE_DEMAND ? 0 : check_rate(&p->fSampleRate, AI_MIN_RATE, AI_MAX_RATE, fix);
}

/* Samples per channel that a read can take now. */
static uint32_t ai_avail(const card *c)
{
    if (!c->ai.init)
        return 0;
    if (c->ai_param.nSampleMode == MODE_ONE_DEMAND)
        return 1;
    if (!c->ai.triggered)
        return 0;
    return c->ai_param.nSampsPerChan - (c->ai_param.nSampleMode == MODE_FINITE ? c->ai.samps : 0);
}

/* The voltage of a sample signal: the input pins are 0 V, nothing being wired to them. */
static double signal_volt(const card *c, uint32_t signal)
{
    RANGE_INFO ao = range_info(0, AO_MAX_VOLTS);
    switch (signal) {
    case SIGNAL_4D096V: return 4.096;
    case SIGNAL_N4D096V: return -4.096;
    case SIGNAL_AO0: return code_volt(&ao, c->ao_out[0]);
    case SIGNAL_NAO0: return -code_volt(&ao, c->ao_out[0]);
    case SIGNAL_AO1: return code_volt(&ao, c->ao_out[1]);
    case SIGNAL_NAO1: return -code_volt(&ao, c->ao_out[1]);
    default: return 0.0;
    }
}

/* Reads up to n samples per channel, interleaved by channel, as volts or as codes. */
static int ai_read(card *c, double *volts, int16_t *codes, uint32_t n, uint32_t *pRead, uint32_t *pAvail)
{
    const AI_PARAM *p = &c->ai_param;
    uint32_t chans = p->nSampChanCount, avail = ai_avail(c);
    if (n > avail)
        n = avail;
    for (uint32_t ch = 0; ch < chans; ch++) {
        RANGE_INFO r = range_info(p->CHParam[ch].nSampleRange, ai_max_volts[p->CHParam[ch].nSampleRange]);
        int16_t code = volt_code(&r, signal_volt(c, p->nSampleSignal));
        for (uint32_t i = 0; i < n; i++) {
            if (volts)
                volts[i * chans + ch] = code_volt(&r, code);
            else
                codes[i * chans + ch] = code;
        }
    }
    c->ai.samps += n;
    *pRead = n;
    *pAvail = ai_avail(c);
    if (!c->ai.init)
        return fail(ERROR_TASK_FAIL);
    return n ? 1 : fail(ERROR_NO_AVAILABLE_SAMPS);
}

int USB3102A_AI_InitTask(void *hDevice, AI_PARAM *pAIParam, void **pSampEvent)
{
    CARD(hDevice);
    (void)pSampEvent; /* no event objects here: the task is polled */
    int err = ai_check(pAIParam, 0);
    if (!err)
        c->ai_param = *pAIParam;
    return task_init(&c->ai, err);
}

int USB3102A_AI_StartTask(void *hDevice)
{
    CARD(hDevice);
    return task_start(&c->ai, c->ai_param.bDTriggerEn || c->ai_param.bATriggerEn);
}

int USB3102A_AI_SendSoftTrig(void *hDevice)
{
    CARD(hDevice);
    return task_trigger(&c->ai);
}

int USB3102A_AI_GetStatus(void *hDevice, STATUS *pAIStatus)
{
    CARD(hDevice);
    uint32_t avail = ai_avail(c);
    return task_status(&c->ai, c->ai_param.nSampleMode, avail, c->ai_param.nSampsPerChan, c->ai.samps + avail, pAIStatus);
}

int USB3102A_AI_WaitUntilTaskDone(void *hDevice, double fTimeout)
{
    CARD(hDevice);
    (void)fTimeout; /* the stand-in's tasks never become done later: it answers at once */
    return task_wait(&c->ai, c->ai_param.nSampleMode);
}

int USB3102A_AI_ReadAnalog(void *hDevice, double *fAnlgArray, uint32_t nReadSampsPerChan,
                           uint32_t *pSampsPerChanRead, uint32_t *pAvailSampsPerChan, double fTimeout)
{
    CARD(hDevice);
    (void)fTimeout;
    return ai_read(c, fAnlgArray, NULL, nReadSampsPerChan, pSampsPerChanRead, pAvailSampsPerChan);
}

int USB3102A_AI_ReadBinary(void *hDevice, int16_t *nBinArray, uint32_t nReadSampsPerChan,
                           uint32_t *pSampsPerChanRead, uint32_t *pAvailSampsPerChan, double fTimeout)
{
    CARD(hDevice);
    (void)fTimeout;
    return ai_read(c, NULL, nBinArray, nReadSampsPerChan, pSampsPerChanRead, pAvailSampsPerChan);
}

int USB3102A_AI_StopTask(void *hDevice)
{
    CARD(hDevice);
    return task_end(&c->ai, 0);
}

int USB3102A_AI_ReleaseTask(void *hDevice)
{
    CARD(hDevice);
    return task_end(&c->ai, 1);
}

int USB3102A_AI_GetMainInfo(void *hDevice, MAIN_INFO *pMainInfo)
{
    CARD(hDevice);
    main_info(pMainInfo, AI_CHANNELS, AI_RANGES, AI_DEPTH);
    return 1;
}

int USB3102A_AI_GetVoltRangeInfo(void *hDevice, uint32_t nChannel, uint32_t nSampleRange, RANGE_INFO *pRangeInfo)
{
    CARD(hDevice);
    if (nChannel >= AI_CHANNELS || nSampleRange >= AI_RANGES)
        return fail(ERROR_TASK_FAIL);
    *pRangeInfo = range_info(nSampleRange, ai_max_volts[nSampleRange]);
    return 1;
}

int USB3102A_AI_GetRateInfo(void *hDevice, RATE_INFO *pRateInfo)
{
    CARD(hDevice);
    rate_info(pRateInfo, AI_MAX_RATE, AI_MIN_RATE);
    return 1;
}

/* pGainInfo: the card has a single gain, so there is nothing in it to apply. */
int USB3102A_AI_ScaleBinToVolt(RANGE_INFO *pRangeInfo, void *pGainInfo, double *fVoltArray, int16_t *nBinArray,
                               uint32_t nScaleSamps, uint32_t *pSampsScaled)
{
    (void)pGainInfo;
    return scale(pRangeInfo, fVoltArray, nBinArray, nScaleSamps, pSampsScaled, 1);
}

int USB3102A_AI_ScaleVoltToBin(RANGE_INFO *pRangeInfo, void *pGainInfo, int16_t *nBinArray, double *fVoltArray,
                               uint32_t nScaleSamps, uint32_t *pSampsScaled)
{
    (void)pGainInfo;
    return scale(pRangeInfo, fVoltArray, nBinArray, nScaleSamps, pSampsScaled, 0);
}

int USB3102A_AI_VerifyParam(void *hDevice, AI_PARAM *pAIParam)
{
    CARD(hDevice);
    return !ai_check(pAIParam, 1);
}

int USB3102A_AI_LoadParam(void *hDevice, AI_PARAM *pAIParam)
{
    CARD(hDevice);
    *pAIParam = c->ai_saved;
    return 1;
}

int USB3102A_AI_SaveParam(void *hDevice, AI_PARAM *pAIParam)
{
    CARD(hDevice);
    c->ai_saved = *pAIParam;
    return 1;
}

int USB3102A_AI_ResetParam(void *hDevice, AI_PARAM *pAIParam)
{
    CARD(hDevice);
    ai_defaults(&c->ai_saved);
    *pAIParam = c->ai_saved;
    return 1;
}

/* ---- analog output ---- */

static int ao_check(AO_PARAM *p, int fix)
{
    CHECK(p->CHParam[0].bChannelEn || p->CHParam[1].bChannelEn, p->CHParam[0].bChannelEn, 1);
    for (int ch = 0; ch < AO_CHANNELS; ch++)
        CHECK(p->CHParam[ch].nSampleRange < AO_RANGES, p->CHParam[ch].nSampleRange, 0);
    CHECK(p->nSampleMode <= MODE_CONTINUOUS, p->nSampleMode, MODE_FINITE);
    CHECK(p->nSampleMode < MODE_FINITE || p->nSampsPerChan >= 1, p->nSampsPerChan, 1);
    return p->nSampleMode == MODE_ONE_DEMAND ? 0 : check_rate(&p->fSampleRate, AO_MIN_RATE, AO_MAX_RATE, fix);
}

/* Samples per channel that the output buffer can still take: one in the single-point modes. */
static uint32_t ao_space(const card *c)
{
    if (!c->ao.init)
        return 0;
    return (c->ao_param.nSampleMode < MODE_FINITE ? 1 : c->ao_param.nSampsPerChan) - c->ao.samps;
}

/* Outputs the buffered samples once the task may: each enabled output ends on its last sample. */
static void ao_play(card *c)
{
    if (!c->ao.samps || (c->ao_param.nSampleMode != MODE_ONE_DEMAND && !c->ao.triggered))
        return;
    for (int ch = 0; ch < AO_CHANNELS; ch++)
        if (c->ao_param.CHParam[ch].bChannelEn)
            c->ao_out[ch] = c->ao_last[ch];
    c->ao.played += c->ao.samps;
    c->ao.samps = 0;
}

/* Writes up to n samples per channel, interleaved over the enabled channels, as volts or as codes. */
static int ao_write(card *c, const double *volts, const int16_t *codes, uint32_t n, uint32_t *pWritten, uint32_t *pAvail)
{
    RANGE_INFO r = range_info(0, AO_MAX_VOLTS);
    uint32_t k = 0;
    if (n > ao_space(c))
        n = ao_space(c);
    for (uint32_t i = 0; i < n; i++)
        for (int ch = 0; ch < AO_CHANNELS; ch++)
            if (c->ao_param.CHParam[ch].bChannelEn) {
                c->ao_last[ch] = volts ? volt_code(&r, volts[k]) : codes[k];
                k++;
            }
    c->ao.samps += n;
    ao_play(c);
    *pWritten = n;
    *pAvail = ao_space(c);
    if (!c->ao.init)
        return fail(ERROR_TASK_FAIL);
    return n ? 1 : fail(ERROR_NO_AVAILABLE_SAMPS);
}

int USB3102A_AO_InitTask(void *hDevice, AO_PARAM *pAOParam, void **pSampEvent)
{
    CARD(hDevice);
    (void)pSampEvent;
    int err = ao_check(pAOParam, 0);
    if (!err)
        c->ao_param = *pAOParam;
    return task_init(&c->ao, err);
}

int USB3102A_AO_StartTask(void *hDevice)
{
    CARD(hDevice);
    int ok = task_start(&c->ao, c->ao_param.bDTriggerEn);
    ao_play(c);
    return ok;
}

int USB3102A_AO_SendSoftTrig(void *hDevice)
{
    CARD(hDevice);
    int ok = task_trigger(&c->ao);
    ao_play(c);
    return ok;
}

int USB3102A_AO_GetStatus(void *hDevice, STATUS *pAOStatus)
{
    CARD(hDevice);
    return task_status(&c->ao, c->ao_param.nSampleMode, ao_space(c), c->ao_param.nSampsPerChan, c->ao.played, pAOStatus);
}

int USB3102A_AO_WaitUntilTaskDone(void *hDevice, double fTimeout)
{
    CARD(hDevice);
    (void)fTimeout;
    return task_wait(&c->ao, c->ao_param.nSampleMode);
}

int USB3102A_AO_WriteAnalog(void *hDevice, double *fAnlgArray, uint32_t nWriteSampsPerChan,
                            uint32_t *pSampsPerChanWritten, uint32_t *pAvailSampsPerChan, double fTimeout)
{
    CARD(hDevice);
    (void)fTimeout;
    return ao_write(c, fAnlgArray, NULL, nWriteSampsPerChan, pSampsPerChanWritten, pAvailSampsPerChan);
}

int USB3102A_AO_WriteBinary(void *hDevice, int16_t *nBinArray, uint32_t nWriteSampsPerChan,
                            uint32_t *pSampsPerChanWritten, uint32_t *pAvailSampsPerChan, double fTimeout)
{
    CARD(hDevice);
    (void)fTimeout;
    return ao_write(c, NULL, nBinArray, nWriteSampsPerChan, pSampsPerChanWritten, pAvailSampsPerChan);
}

int USB3102A_AO_ReadbackAnalog(void *hDevice, double *fAnlgArray)
{
    CARD(hDevice);
    RANGE_INFO r = range_info(0, AO_MAX_VOLTS);
    uint32_t n;
    return scale(&r, fAnlgArray, c->ao_out, AO_CHANNELS, &n, 1);
}

int USB3102A_AO_ReadbackBinary(void *hDevice, int16_t *nBinArray)
{
    CARD(hDevice);
    memcpy(nBinArray, c->ao_out, sizeof c->ao_out);
    return 1;
}

int USB3102A_AO_StopTask(void *hDevice)
{
    CARD(hDevice);
    return task_end(&c->ao, 0);
}

int USB3102A_AO_ReleaseTask(void *hDevice)
{
    CARD(hDevice);
    return task_end(&c->ao, 1);
}

int USB3102A_AO_GetMainInfo(void *hDevice, MAIN_INFO *pMainInfo)
{
    CARD(hDevice);
    main_info(pMainInfo, AO_CHANNELS, AO_RANGES, AO_DEPTH);
    return 1;
}

int USB3102A_AO_GetVoltRangeInfo(void *hDevice, uint32_t nChannel, uint32_t nSampleRange, RANGE_INFO *pRangeInfo)
{
    CARD(hDevice);
    if (nChannel >= AO_CHANNELS || nSampleRange >= AO_RANGES)
        return fail(ERROR_TASK_FAIL);
    *pRangeInfo = range_info(nSampleRange, AO_MAX_VOLTS);
    return 1;
}

int USB3102A_AO_GetRateInfo(void *hDevice, RATE_INFO *pRateInfo)
{
    CARD(hDevice);
    rate_info(pRateInfo, AO_MAX_RATE, AO_MIN_RATE);
    return 1;
}

int USB3102A_AO_ScaleBinToVolt(RANGE_INFO *pRangeInfo, double *fVoltArray, int16_t *nBinArray, uint32_t nScaleSamps,
                               uint32_t *pSampsScaled)
{
    return scale(pRangeInfo, fVoltArray, nBinArray, nScaleSamps, pSampsScaled, 1);
}

int USB3102A_AO_ScaleVoltToBin(RANGE_INFO *pRangeInfo, int16_t *nBinArray, double *fVoltArray, uint32_t nScaleSamps,
                               uint32_t *pSampsScaled)
{
    return scale(pRangeInfo, fVoltArray, nBinArray, nScaleSamps, pSampsScaled, 0);
}

int USB3102A_AO_VerifyParam(void *hDevice, AO_PARAM *pAOParam)
{
    CARD(hDevice);
    return !ao_check(pAOParam, 1);
}

int USB3102A_AO_LoadParam(void *hDevice, AO_PARAM *pAOParam)
{
    CARD(hDevice);
    *pAOParam = c->ao_saved;
    return 1;
}

int USB3102A_AO_SaveParam(void *hDevice, AO_PARAM *pAOParam)
{
    CARD(hDevice);
    c->ao_saved = *pAOParam;
    return 1;
}

int USB3102A_AO_ResetParam(void *hDevice, AO_PARAM *pAOParam)
{
    CARD(hDevice);
    ao_defaults(&c->ao_saved);
    *pAOParam = c->ao_saved;
    return 1;
}

/* ---- counter ---- */

/* True for a counter channel of an open card that is set up (or any channel, with any set). */
static int ctr_ok(const card *c, uint32_t ch, int any)
{
    return (c && ch < CTR_CHANNELS && (any || c->ctr[ch].init)) || fail(ERROR_TASK_FAIL);
}

int USB3102A_CTR_InitTask(void *hDevice, uint32_t nChannel, CTR_PARAM *pCTRParam)
{
    card *c = dev(hDevice);
    if (!ctr_ok(c, nChannel, 1) || pCTRParam->nPulseDir > PULSEDIR_CHANGE)
        return fail(ERROR_TASK_FAIL);
    counter *t = &c->ctr[nChannel];
    t->param = *pCTRParam;
    t->init = 1;
    t->running = 0;
    if (pCTRParam->bInitReset)
        t->count = 0;
    return 1;
}

int USB3102A_CTR_StartTask(void *hDevice, uint32_t nChannel)
{
    card *c = dev(hDevice);
    if (!ctr_ok(c, nChannel, 0))
        return 0;
    c->ctr[nChannel].running = 1;
    return 1;
}

int USB3102A_CTR_ReadCounter(void *hDevice, uint32_t nChannel, uint32_t *pCountVal)
{
    card *c = dev(hDevice);
    if (!ctr_ok(c, nChannel, 0))
        return 0;
    *pCountVal = c->ctr[nChannel].count;
    return 1;
}

int USB3102A_CTR_StopTask(void *hDevice, uint32_t nChannel)
{
    card *c = dev(hDevice);
    if (!ctr_ok(c, nChannel, 0))
        return 0;
    c->ctr[nChannel].running = 0;
    return 1;
}

int USB3102A_CTR_ReleaseTask(void *hDevice, uint32_t nChannel)
{
    card *c = dev(hDevice);
    if (!ctr_ok(c, nChannel, 0))
        return 0;
    c->ctr[nChannel].init = c->ctr[nChannel].running = 0;
    return 1;
}

/* ---- digital I/O ---- */

/* True for a port of an open card that is set up (or any port, with any set). */
static int port_ok(const card *c, uint32_t nPort, int any)
{
    return (c && nPort < DIO_PORTS && (any || c->dio[nPort].init)) || fail(ERROR_TASK_FAIL);
}

/* An output line reads what was written to it; an input line reads the same line of the other
   port when that is an output (the ports are wired line for line), else 0. */
static int dio_level(const card *c, uint32_t nPort, uint32_t line)
{
    for (uint32_t k = 0; k < DIO_PORTS; k++) {
        const port *p = &c->dio[(nPort + k) % DIO_PORTS];
        if (p->param.bOutputEn[line])
            return p->out[line];
    }
    return 0;
}

/* Drives an output line. Line n of port 0 is wired to counter n's input, which counts its edges. */
static void dio_drive(card *c, uint32_t nPort, uint32_t line, uint32_t value)
{
    int before = dio_level(c, 0, line);
    c->dio[nPort].out[line] = value != 0;
    int after = dio_level(c, 0, line);
    if (line < CTR_CHANNELS && c->ctr[line].running && before != after) {
        uint32_t dir = c->ctr[line].param.nPulseDir;
        /* FALLING (0) counts the edges that end low, RISING (1) those that end high */
        if (dir == PULSEDIR_CHANGE || dir == (uint32_t)after)
            c->ctr[line].count++;
    }
}

int USB3102A_DIO_InitTask(void *hDevice, uint32_t nPort, DIO_PARAM *pDIOParam)
{
    card *c = dev(hDevice);
    if (!port_ok(c, nPort, 1))
        return 0;
    c->dio[nPort].param = *pDIOParam;
    c->dio[nPort].init = 1;
    return 1;
}

int USB3102A_DIO_GetParam(void *hDevice, uint32_t nPort, DIO_PARAM *pDIOParam)
{
    card *c = dev(hDevice);
    if (!port_ok(c, nPort, 0))
        return 0;
    *pDIOParam = c->dio[nPort].param;
    return 1;
}

int USB3102A_DIO_ReadPort(void *hDevice, uint32_t nPort, uint32_t *pPortData)
{
    card *c = dev(hDevice);
    if (!port_ok(c, nPort, 0))
        return 0;
    *pPortData = 0;
    for (uint32_t line = 0; line < DIO_LINES; line++)
        *pPortData |= (uint32_t)dio_level(c, nPort, line) << line;
    return 1;
}

int USB3102A_DIO_WritePort(void *hDevice, uint32_t nPort, uint32_t nPortData)
{
    card *c = dev(hDevice);
    if (!port_ok(c, nPort, 0))
        return 0;
    for (uint32_t line = 0; line < DIO_LINES; line++)
        if (c->dio[nPort].param.bOutputEn[line])
            dio_drive(c, nPort, line, (nPortData >> line) & 1);
    return 1;
}

int USB3102A_DIO_ReadLines(void *hDevice, uint32_t nPort, uint32_t *bLineDataArray)
{
    card *c = dev(hDevice);
    if (!port_ok(c, nPort, 0))
        return 0;
    for (uint32_t line = 0; line < DIO_LINES; line++)
        bLineDataArray[line] = dio_level(c, nPort, line);
    return 1;
}

int USB3102A_DIO_WriteLines(void *hDevice, uint32_t nPort, uint32_t *bLineDataArray)
{
    card *c = dev(hDevice);
    if (!port_ok(c, nPort, 0))
        return 0;
    for (uint32_t line = 0; line < DIO_LINES; line++)
        if (c->dio[nPort].param.bOutputEn[line])
            dio_drive(c, nPort, line, bLineDataArray[line]);
    return 1;
}

int USB3102A_DIO_ReadLine(void *hDevice, uint32_t nPort, uint32_t nLine, uint32_t *pLineData)
{
    card *c = dev(hDevice);
    if (!port_ok(c, nPort, 0) || nLine >= DIO_LINES)
        return fail(ERROR_TASK_FAIL);
    *pLineData = dio_level(c, nPort, nLine);
    return 1;
}

int USB3102A_DIO_WriteLine(void *hDevice, uint32_t nPort, uint32_t nLine, uint32_t bLineData)
{
    card *c = dev(hDevice);
    if (!port_ok(c, nPort, 0) || nLine >= DIO_LINES || !c->dio[nPort].param.bOutputEn[nLine])
        return fail(ERROR_TASK_FAIL);
    dio_drive(c, nPort, nLine, bLineData);
    return 1;
}

int USB3102A_DIO_ReleaseTask(void *hDevice, uint32_t nPort)
{
    card *c = dev(hDevice);
    if (!port_ok(c, nPort, 0))
        return 0;
    memset(&c->dio[nPort], 0, sizeof c->dio[nPort]);
    return 1;
}

/* ---- identity and setup ---- */

int USB3102A_DEV_ConfigDialog(void *hDevice)
{
    CARD(hDevice);
    return 1; /* no window here: there is nothing more to set up */
}

int USB3102A_DEV_Find(int32_t *bLgcIdxList, int32_t *bPhysIdxList, int32_t *bUsedList, uint32_t nDemandCnt,
                      uint32_t *pFoundCnt)
{
    uint32_t n = nDemandCnt < CARD_COUNT ? nDemandCnt : CARD_COUNT;
    for (uint32_t i = 0; i < n; i++) {
        bLgcIdxList[i] = i;
        bPhysIdxList[i] = cards[i].phys;
        bUsedList[i] = cards[i].open;
    }
    *pFoundCnt = n;
    return 1;
}

int USB3102A_AI_IsCaled(void *hDevice, int32_t *pCaled)
{
    CARD(hDevice);
    *pCaled = c->ai_caled;
    return 1;
}

int USB3102A_AI_SelfCal(void *hDevice)
{
    CARD(hDevice);
    c->ai_caled = 1;
    return 1;
}

int USB3102A_AO_IsCaled(void *hDevice, int32_t *pCaled)
{
    CARD(hDevice);
    *pCaled = c->ao_caled;
    return 1;
}

int USB3102A_AO_SelfCal(void *hDevice)
{
    CARD(hDevice);
    c->ao_caled = 1;
    return 1;
}

int USB3102A_DEV_GetPhysIdx(void *hDevice, uint32_t *pPhysIdx)
{
    CARD(hDevice);
    *pPhysIdx = c->phys;
    return 1;
}

int USB3102A_DEV_SetPhysIdx(void *hDevice, uint32_t nPhysIdx)
{
    CARD(hDevice);
    for (int i = 0; i < CARD_COUNT; i++)
        if (&cards[i] != c && cards[i].phys == nPhysIdx)
            return fail(ERROR_TASK_FAIL);
    c->phys = nPhysIdx;
    return 1;
}

int USB3102A_DEV_GetVersion(void *hDevice, uint32_t *pDllVer, uint32_t *pDriverVer, uint32_t *pFirmwareVer)
{
    CARD(hDevice);
    *pDllVer = DLL_VERSION;
    *pDriverVer = DRIVER_VERSION;
    *pFirmwareVer = FIRMWARE_VERSION;
    return 1;
}

int USB3102A_DEV_GetSerialNum(void *hDevice, uint32_t *pSerialNum)
{
    CARD(hDevice);
    *pSerialNum = SERIAL_NUM_BASE + (uint32_t)(c - cards);
    return 1;
}

int USB3102A_DEV_GetUserPID(void *hDevice, uint32_t *pUserPID)
{
    CARD(hDevice);
    *pUserPID = c->user_pid;
    return 1;
}

int USB3102A_DEV_SetUserPID(void *hDevice, uint32_t nUserPID)
{
    CARD(hDevice);
    c->user_pid = nUserPID;
    return 1;
}

int USB3102A_DEV_GetPowerMode(void *hDevice, uint32_t *pPowerMode)
{
    CARD(hDevice);
    *pPowerMode = POWER_MODE;
    return 1;
}

/* ---- files: a handle is the file descriptor plus one, so that 0 stands for failure ---- */

void *USB3102A_FILE_Create(char *strFileName, int32_t nOptMode)
{
    static const int flags[] = { 0, O_CREAT | O_EXCL, O_CREAT | O_TRUNC, 0, O_CREAT };
    int fd = nOptMode >= FILE_CREATE_NEW && nOptMode <= FILE_OPEN_ALWAYS ? open(strFileName, O_RDWR | flags[nOptMode], 0666) : -1;
    if (fd < 0)
        fail(ERROR_TASK_FAIL);
    return (void *)(intptr_t)(fd + 1);
}

static int fd_of(void *hFile)
{
    return (int)(intptr_t)hFile - 1;
}

uint32_t USB3102A_FILE_Read(void *hFile, void *pDataBuffer, uint32_t nSizeBytes)
{
    ssize_t n = read(fd_of(hFile), pDataBuffer, nSizeBytes);
    return n < 0 ? (uint32_t)fail(ERROR_TASK_FAIL) : (uint32_t)n;
}

uint32_t USB3102A_FILE_Write(void *hFile, void *pDataBuffer, uint32_t nSizeBytes)
{
    ssize_t n = write(fd_of(hFile), pDataBuffer, nSizeBytes);
    return n < 0 ? (uint32_t)fail(ERROR_TASK_FAIL) : (uint32_t)n;
}

uint64_t USB3102A_FILE_GetLength(void *hFile)
{
    struct stat st;
    return fstat(fd_of(hFile), &st) ? (uint64_t)fail(ERROR_TASK_FAIL) : (uint64_t)st.st_size;
}

int USB3102A_FILE_SetOffset(void *hFile, int64_t nOffsetBytes, int32_t nBaseMode)
{
    static const int whence[] = { SEEK_SET, SEEK_CUR, SEEK_END }; /* BEGIN, CURRENT, END */
    if (nBaseMode < 0 || nBaseMode > 2 || lseek(fd_of(hFile), nOffsetBytes, whence[nBaseMode]) < 0)
        return fail(ERROR_TASK_FAIL);
    return 1;
}

uint64_t USB3102A_FILE_GetDiskFreeBytes(char *strDiskName)
{
    struct statvfs fs;
    return statvfs(strDiskName, &fs) ? (uint64_t)fail(ERROR_TASK_FAIL) : (uint64_t)fs.f_bavail * fs.f_frsize;
}

int USB3102A_FILE_Release(void *hFile)
{
    return close(fd_of(hFile)) ? fail(ERROR_TASK_FAIL) : 1;
}

/* ---- aux ---- */

int USB3102A_AUX_kbhit(void)
{
    int waiting = 0;
    return ioctl(STDIN_FILENO, FIONREAD, &waiting) == 0 && waiting > 0;
}

uint8_t USB3102A_AUX_getch(void)
{
    uint8_t ch = 0;
    return read(STDIN_FILENO, &ch, 1) == 1 ? ch : 0;
}

int USB3102A_AUX_DelayTime(uint32_t nMicrosecond)
{
    struct timespec left = { nMicrosecond / 1000000, (long)(nMicrosecond % 1000000) * 1000 };
    while (nanosleep(&left, &left) && errno == EINTR)
        ;
    return 1;
}

/* The monotonic clock in the asked unit; AUTO picks the largest unit that it counts at least one of. */
double USB3102A_AUX_GetCPUTime(int32_t nUnitType, int32_t *pRetUnitType, uint8_t *strUnitType)
{
    static const double unit_ns[] = { 1, 1e3, 1e6, 1e9, 60e9, 3600e9, 86400e9 };
    static const char *const names[] = { "ns", "us", "ms", "s", "m", "h", "d" };
    struct timespec now;
    clock_gettime(CLOCK_MONOTONIC, &now);
    double ns = now.tv_sec * 1e9 + now.tv_nsec;
    if (nUnitType == UNIT_AUTO)
        for (nUnitType = UNIT_D; nUnitType > UNIT_NS && ns < unit_ns[nUnitType]; nUnitType--)
            ;
    else if (nUnitType < UNIT_NS || nUnitType > UNIT_D)
        return fail(ERROR_TASK_FAIL);
    *pRetUnitType = nUnitType;
    strcpy((char *)strUnitType, names[nUnitType]);
    return ns / unit_ns[nUnitType];
}
