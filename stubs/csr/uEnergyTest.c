/* Stand-in for the CSR uEnergy test library uEnergyTest.dll and the Bluetooth LE chip behind it, with the
 * functions the launcher server calls through P/Invoke (AutomationInterfaceService.cs). Built to
 * stubs/lib/libuEnergyTest.so by the Makefile beside it. One simulated chip: port "UE0" with transport
 * "UETRANS=0". Codes: 0 OK, negative errors (-3 invalid handle, -10 invalid parameter, -11 buffer too
 * small, -20 device connection, -34 firmware file). A radio test keeps running on the chip when a handle
 * is closed; the receiver counts the packets of a tester that sends standard 37-byte LE test packets
 * at 0 dBm, one per test packet interval, and reports their RSSI after free-space loss over 1 m. */
#include <math.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>

#define UET_OK 0
#define UET_ERR_INVALID_HANDLE -3
#define UET_ERR_PARAM_INVALID -10
#define UET_ERR_PARAM_TOO_SMALL -11
#define UET_ERR_DUT_CONN -20
#define UET_ERR_FW_XBV -34
#define TESTER_LENGTH 37

static const char UE_PORT[] = "UE0", UE_TRANS[] = "UETRANS=0";

struct handle { struct handle *next; };
static struct handle *opened;
enum { IDLE, RX, TX };
static struct { int mode; uint8_t channel; long long start; uint16_t rxCount; } chip;

static long long micros(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return t.tv_sec * 1000000LL + t.tv_nsec / 1000;
}

/* One packet per test packet interval ceil((L * 8 + 249) / 625) * 625 us, L = payload + 10 bytes. */
static uint16_t received(void)
{
    long long n;
    if (chip.mode != RX)
        return chip.rxCount;
    n = (micros() - chip.start) / (((TESTER_LENGTH + 10) * 8 + 249 + 624) / 625 * 625);
    return n > 0xFFFF ? 0xFFFF : (uint16_t)n;
}

static struct handle **find(void *handle)
{
    struct handle **p = &opened;
    while (*p && *p != handle)
        p = &(*p)->next;
    return handle && *p ? p : NULL;
}

/* The first two bytes of a firmware (.xbv) file, little-endian, are its CS version. */
static int readCsVersion(const char *filePath, uint16_t *csVersion)
{
    unsigned char b[2];
    FILE *f = filePath ? fopen(filePath, "rb") : NULL;
    int ok = f && fread(b, 1, 2, f) == 2;
    if (f)
        fclose(f);
    if (!ok)
        return UET_ERR_FW_XBV;
    *csVersion = b[0] | b[1] << 8;
    return UET_OK;
}

/* Fills ports and trans (maxLen bytes each) with comma-separated lists; when maxLen is too small it
 * is set to the length needed and nothing is filled. */
int uetGetTransports(uint16_t *maxLen, char *ports, char *trans, uint16_t *count)
{
    uint16_t need = sizeof UE_TRANS > sizeof UE_PORT ? sizeof UE_TRANS : sizeof UE_PORT;
    if (*maxLen < need) {
        *maxLen = need;
        return UET_ERR_PARAM_TOO_SMALL;
    }
    strcpy(ports, UE_PORT);
    strcpy(trans, UE_TRANS);
    *count = 1;
    return UET_OK;
}

int uetOpen(const char *connOpts, const char *csKeyFile, void **handle)
{
    struct handle *h;
    *handle = NULL;
    if (!connOpts || strcmp(connOpts, UE_TRANS))
        return UET_ERR_DUT_CONN;
    h = malloc(sizeof *h);
    h->next = opened;
    opened = h;
    *handle = h;
    return UET_OK;
}

int uetLoadPtFirmware(void *handle, const char *filePath, uint8_t useCsCache)
{
    uint16_t csVersion;
    return find(handle) ? readCsVersion(filePath, &csVersion) : UET_ERR_INVALID_HANDLE;
}

int uetGetPtFwCsVersion(void *handle, const char *filePath, uint16_t *csVersion)
{
    return find(handle) ? readCsVersion(filePath, csVersion) : UET_ERR_INVALID_HANDLE;
}

static int start(void *handle, int mode, uint8_t channel)
{
    if (!find(handle))
        return UET_ERR_INVALID_HANDLE;
    if (channel > 39)
        return UET_ERR_PARAM_INVALID;
    chip.mode = mode;
    chip.channel = channel;
    chip.rxCount = 0;
    chip.start = micros();
    return UET_OK;
}

int uetRadTxStart(void *handle, uint8_t channel, uint8_t txLength, uint8_t payload, uint16_t numPackets)
{
    return start(handle, TX, channel);
}

int uetRadRxStart(void *handle, uint8_t channel)
{
    return start(handle, RX, channel);
}

/* The packets of the running or last receiver test, and their average RSSI in dBm (0 when none). */
int uetRadRxGetResults(void *handle, uint16_t *numPackets, int16_t *rssiAverage, int32_t *reserved)
{
    if (!find(handle))
        return UET_ERR_INVALID_HANDLE;
    *numPackets = received();
    *rssiAverage = *numPackets ? (int16_t)-lround(20 * log10(2402 + 2 * chip.channel) - 27.55) : 0;
    *reserved = 0;
    return UET_OK;
}

int uetRadStop(void *handle)
{
    if (!find(handle))
        return UET_ERR_INVALID_HANDLE;
    chip.rxCount = received();
    chip.mode = IDLE;
    return UET_OK;
}

int uetClose(void *handle)
{
    struct handle **p = find(handle), *h;
    if (!p)
        return UET_ERR_INVALID_HANDLE;
    h = *p;
    *p = h->next;
    free(h);
    return UET_OK;
}
