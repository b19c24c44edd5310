/*
 * Stands in for the modem-control lines (RTS, DTR, CTS, DSR, CD) of a real serial port, which a
 * pseudo-terminal lacks. Mono's SerialPort sets RTS and DTR through ioctl TIOCMGET/TIOCMSET/
 * TIOCMBIS/TIOCMBIC, and these fail on a pty, so opening a socat pty as "COM<n>" throws.
 * Preloaded (LD_PRELOAD=stubs/lib/libptymodem.so), this ioctl passes every call through and,
 * only when one of those four fails on a terminal, keeps the lines in a fake modem state instead.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <unistd.h>

static int modem = TIOCM_CTS | TIOCM_DSR | TIOCM_CD;

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    va_list ap;
    va_start(ap, request);
    int *bits = va_arg(ap, int *);
    va_end(ap);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");

    int result = real_ioctl(fd, request, bits);
    if (result == 0 || !isatty(fd))
        return result;
    switch (request) {
    case TIOCMGET: *bits = modem; return 0;
    case TIOCMSET: modem = *bits; return 0;
    case TIOCMBIS: modem |= *bits; return 0;
    case TIOCMBIC: modem &= ~*bits; return 0;
    }
    return result;
}
