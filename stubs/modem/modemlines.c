/* Stand-in for a GSM modem's control lines (DTR, RTS ...), preloaded (LD_PRELOAD) into the program
 * that talks to the modem. The modem is a pty that modem.sh links as COM<n>; a pty has no modem
 * lines, so the ioctls that read and set them (TIOCMGET, TIOCMSET, TIOCMBIS, TIOCMBIC) fail there
 * with ENOTTY and Mono's SerialPort.Open fails. Here they keep the lines' state instead; every
 * other ioctl, and these on a real serial port, go to the C library. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

static int lines;

__attribute__((visibility("default"))) int ioctl(int fd, unsigned long request, ...)
{
    static int (*real)(int, unsigned long, ...);
    va_list ap;
    va_start(ap, request);
    int *arg = va_arg(ap, int *);
    va_end(ap);
    if (!real)
        real = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    int r = real(fd, request, arg);
    if (r == -1 && errno == ENOTTY) {
        switch (request) {
        case TIOCMGET: *arg = lines; return 0;
        case TIOCMSET: lines = *arg; return 0;
        case TIOCMBIS: lines |= *arg; return 0;
        case TIOCMBIC: lines &= ~*arg; return 0;
        }
    }
    return r;
}
