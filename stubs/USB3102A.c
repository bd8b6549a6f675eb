/*
 * Stand-in for the USB3102A card's driver DLL and for the card itself: no real card or driver can
 * be had here. It plays two cards in this process's memory, with the behaviour that the Declare
 * statements of src/ expect, and it is built into the output folder as both USB3102A.dll and
 * USB3102A_64.dll (two copies, each with its own state). On failure a call returns FALSE (0) and
 * sets errno to an ERROR_* value, which .NET hands on as Marshal.GetLastWin32Error().
 */
#include <errno.h>
#include <stdint.h>
#include <string.h>

#define ERROR_NO_AVAILABLE_SAMPS ((int)0xE0000001)
#define ERROR_TASK_FAIL ((int)0xE0000002)
#define ERROR_RATE_OVER_RANGE ((int)0xE0000003)

/* The stand-in's own figures */
#define CARD_COUNT 2
#define USB_SPEED_HIGH 2

typedef struct {
    int open;
    uint32_t phys;
} card;

static card cards[CARD_COUNT];

__attribute__((constructor)) static void cards_init(void)
{
    for (uint32_t i = 0; i < CARD_COUNT; i++)
        cards[i].phys = i;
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
