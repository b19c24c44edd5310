/*
 * Stands in for the CSR BlueCore USB driver (device \\.\csrbc01) and the Bluetooth controller
 * behind it, as the library's USB class reaches them through kernel32: CreateFileW opens the
 * driver, DeviceIoControl with IOCTL_CSRBC_SEND_HCI_COMMAND (0x00220000) takes one HCI command
 * packet (opcode low, opcode high, parameter length, parameters) and IOCTL_CSRBC_GET_HCI_EVENT
 * (0x00220004) gives back the next HCI event packet (event code, parameter length, parameters),
 * CloseHandle closes the handle. Built to libkernel32.so; Mono finds it for DllImport "kernel32"
 * through LD_LIBRARY_PATH.
 * The controller answers every command with its Command Complete event (status 0, or 0x12 when
 * the parameter length byte does not match the bytes sent). LE Test End returns the number of
 * packets received since LE (Enhanced) Receiver Test started: one per 625 us, as from a tester
 * sending a packet every 625 us. Win32 error codes are left in errno, where Mono reads them for
 * Marshal.GetLastWin32Error.
 */
#include <errno.h>
#include <stdint.h>
#include <string.h>
#include <time.h>

#define ERROR_INVALID_FUNCTION 1
#define ERROR_FILE_NOT_FOUND 2
#define ERROR_INVALID_HANDLE 6
#define ERROR_INVALID_PARAMETER 87
#define ERROR_INSUFFICIENT_BUFFER 122
#define ERROR_TIMEOUT 1460
#define IOCTL_CSRBC_SEND_HCI_COMMAND 0x00220000u
#define IOCTL_CSRBC_GET_HCI_EVENT 0x00220004u
#define INVALID_HANDLE_VALUE ((void *)-1)
#define QUEUE 16

struct event { uint8_t b[258]; uint32_t len; };
struct dev { int open; struct event q[QUEUE]; int head, count; };

static struct dev devs[8];
static int rx_test;            /* 1 while LE (Enhanced) Receiver Test runs */
static struct timespec rx_start;

static int fail(int code) { errno = code; return 0; }

static struct dev *dev_of(void *h)
{
    struct dev *d = h;
    if (d < devs || d >= devs + 8 || !d->open) return NULL;
    return d;
}

void *CreateFileW(const uint16_t *name, uint32_t access, uint32_t share, void *sa,
                  uint32_t disposition, uint32_t flags, void *tmpl)
{
    static const char dev_name[] = "\\\\.\\csrbc01";
    size_t i;
    for (i = 0; dev_name[i]; i++) {
        uint16_t c = name[i];
        if (c >= 'A' && c <= 'Z') c += 32;
        if (c != (uint8_t)dev_name[i]) break;
    }
    if (dev_name[i] || name[i]) { errno = ERROR_FILE_NOT_FOUND; return INVALID_HANDLE_VALUE; }
    for (i = 0; i < 8; i++)
        if (!devs[i].open) {
            memset(&devs[i], 0, sizeof devs[i]);
            devs[i].open = 1;
            return &devs[i];
        }
    errno = ERROR_FILE_NOT_FOUND;
    return INVALID_HANDLE_VALUE;
}

int CloseHandle(void *h)
{
    struct dev *d = dev_of(h);
    if (!d) return fail(ERROR_INVALID_HANDLE);
    d->open = 0;
    return 1;
}

/* The controller: one HCI command in, its Command Complete event queued for the handle. */
static void hci_command(struct dev *d, const uint8_t *cmd, uint32_t len)
{
    uint16_t opcode = cmd[0] | cmd[1] << 8;
    struct event *e = &d->q[(d->head + d->count) % QUEUE];
    uint32_t packets = 0;

    if (d->count == QUEUE) d->head = (d->head + 1) % QUEUE; else d->count++;
    e->b[0] = 0x0E;
    e->b[2] = 1;
    e->b[3] = cmd[0];
    e->b[4] = cmd[1];
    e->b[5] = (len == 3u + cmd[2]) ? 0x00 : 0x12;
    e->len = 6;
    if (e->b[5] == 0) {
        if (opcode == 0x0C03) rx_test = 0;                        /* HCI Reset */
        if (opcode == 0x201D || opcode == 0x2033) {                /* LE (Enhanced) Receiver Test */
            rx_test = 1;
            clock_gettime(CLOCK_MONOTONIC, &rx_start);
        }
        if (opcode == 0x201E || opcode == 0x2034) rx_test = 0;     /* LE (Enhanced) Transmitter Test */
        if (opcode == 0x201F) {                                    /* LE Test End */
            if (rx_test) {
                struct timespec now;
                clock_gettime(CLOCK_MONOTONIC, &now);
                packets = ((now.tv_sec - rx_start.tv_sec) * 1000000L + (now.tv_nsec - rx_start.tv_nsec) / 1000) / 625;
                if (packets > 0xFFFF) packets = 0xFFFF;
            }
            rx_test = 0;
            e->b[6] = packets & 0xFF;
            e->b[7] = packets >> 8;
            e->len = 8;
        }
    }
    e->b[1] = e->len - 2;
}

int DeviceIoControl(void *h, uint32_t code, void *in, uint32_t in_size, void *out,
                    uint32_t out_size, uint32_t *returned, void *overlapped)
{
    struct dev *d = dev_of(h);
    if (!d) return fail(ERROR_INVALID_HANDLE);
    if (returned) *returned = 0;
    if (code == IOCTL_CSRBC_SEND_HCI_COMMAND) {
        if (!in || in_size < 3 || in_size > 258) return fail(ERROR_INVALID_PARAMETER);
        hci_command(d, in, in_size);
        return 1;
    }
    if (code == IOCTL_CSRBC_GET_HCI_EVENT) {
        struct event *e = &d->q[d->head];
        if (d->count == 0) return fail(ERROR_TIMEOUT);
        if (!out || out_size < e->len) return fail(ERROR_INSUFFICIENT_BUFFER);
        memcpy(out, e->b, e->len);
        if (returned) *returned = e->len;
        d->head = (d->head + 1) % QUEUE;
        d->count--;
        return 1;
    }
    return fail(ERROR_INVALID_FUNCTION);
}
