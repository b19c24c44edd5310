/* Stand-in for the CSR radio test engine library TestEngine.dll (its USB and SPI transports) and the
 * Bluetooth chip behind it, with the functions the launcher server calls through P/Invoke
 * (AutomationInterfaceService.cs). Built to stubs/lib/libTestEngine.so by the Makefile beside it.
 * One simulated chip per transport: USB device "\\.\csr0"; SPI port "SPI0" with transport "SPIPORT=0".
 * Status codes: -1 invalid handle, 0 error, 1 OK. A radio test keeps running on the chip when a handle
 * is closed; the received packet count follows from how long the receiver test has run and the LE test
 * packet interval for its packet length. */
#include <stdint.h>
#include <string.h>
#include <time.h>

#define TE_INVALID_HANDLE -1
#define TE_ERROR 0
#define TE_OK 1
#define MAX_HANDLES 64

static const char USB_DEVICE[] = "\\\\.\\csr0", SPI_PORT[] = "SPI0", SPI_TRANS[] = "SPIPORT=0";

enum { IDLE, RX, TX };
struct chip { int mode; uint8_t channel, txLength, txPayload; long long start; uint16_t rxCount; };
static struct chip chips[2]; /* USB, SPI */
static struct { uint32_t handle; struct chip *chip; } opened[MAX_HANDLES];
static uint32_t lastHandle;

static long long micros(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return t.tv_sec * 1000000LL + t.tv_nsec / 1000;
}

/* Packets received so far: a receiver test counts one packet per test packet interval
 * ceil((L * 8 + 249) / 625) * 625 us, L = payload length + 10 bytes of preamble, address, header, CRC. */
static uint16_t received(struct chip *c)
{
    long long interval, n;
    if (c->mode != RX)
        return c->rxCount;
    interval = ((c->txLength + 10) * 8 + 249 + 624) / 625 * 625;
    n = (micros() - c->start) / interval;
    return n > 0xFFFF ? 0xFFFF : (uint16_t)n;
}

static uint32_t addHandle(struct chip *c)
{
    for (int i = 0; i < MAX_HANDLES; i++)
        if (!opened[i].handle) {
            opened[i].handle = ++lastHandle;
            opened[i].chip = c;
            return lastHandle;
        }
    return 0;
}

static int slotOf(uint32_t handle)
{
    for (int i = 0; handle && i < MAX_HANDLES; i++)
        if (opened[i].handle == handle)
            return i;
    return -1;
}

/* transport 2 is USB; returns 0 when the device is not there. */
uint32_t openTestEngine(int transport, const char *transportDevice, uint32_t dataRate, int retryTimeOut, int usbTimeOut)
{
    return transport == 2 && transportDevice && !strcmp(transportDevice, USB_DEVICE) ? addHandle(&chips[0]) : 0;
}

/* Fills ports and trans (maxLen bytes each) with comma-separated lists; when maxLen is too small it
 * is set to the length needed and nothing is filled. */
int teGetAvailableSpiPorts(uint16_t *maxLen, char *ports, char *trans, uint16_t *count)
{
    uint16_t need = sizeof SPI_TRANS > sizeof SPI_PORT ? sizeof SPI_TRANS : sizeof SPI_PORT;
    if (*maxLen < need) {
        *maxLen = need;
        return TE_ERROR;
    }
    strcpy(ports, SPI_PORT);
    strcpy(trans, SPI_TRANS);
    *count = 1;
    return TE_OK;
}

uint32_t openTestEngineSpiTrans(const char *trans, int multi)
{
    return trans && !strcmp(trans, SPI_TRANS) ? addHandle(&chips[1]) : 0;
}

/* command 0 ends the running test, 1 starts the receiver test, 2 the transmitter test; RF channels 0 to 39. */
int radiotestBle(uint32_t handle, uint16_t command, uint8_t channel, uint8_t txLength, uint8_t txPayload)
{
    int i = slotOf(handle);
    struct chip *c;
    if (i < 0)
        return TE_INVALID_HANDLE;
    c = opened[i].chip;
    if (command == 0) {
        c->rxCount = received(c);
        c->mode = IDLE;
        return TE_OK;
    }
    if (command > 2 || channel > 39)
        return TE_ERROR;
    c->rxCount = 0;
    c->mode = command == 1 ? RX : TX;
    c->channel = channel;
    c->txLength = txLength;
    c->txPayload = txPayload;
    c->start = micros();
    return TE_OK;
}

/* The packets received by the running or last receiver test (0 after a transmitter test). */
int hqGetBleRxPktCount(uint32_t handle, int timeout, uint16_t *pktCount)
{
    int i = slotOf(handle);
    if (i < 0)
        return TE_INVALID_HANDLE;
    *pktCount = received(opened[i].chip);
    return TE_OK;
}

int closeTestEngine(uint32_t handle)
{
    int i = slotOf(handle);
    if (i < 0)
        return TE_INVALID_HANDLE;
    opened[i].handle = 0;
    return TE_OK;
}
