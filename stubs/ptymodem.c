/* Stand-in for a serial device's modem lines (RTS, DTR, CTS, ...), which a pseudo-terminal lacks.
 * Built into ptymodem.so and preloaded into mono (LD_PRELOAD), it answers TIOCMGET, TIOCMSET,
 * TIOCMBIS and TIOCMBIC when the real ioctl fails with ENOTTY, keeping the lines of each file
 * descriptor here, so that SerialPort.Open() works on the loopback device. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

static int lines[1024];

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    va_list ap;
    va_start(ap, request);
    void *arg = va_arg(ap, void *);
    va_end(ap);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    int rc = real_ioctl(fd, request, arg);
    if (rc == 0 || errno != ENOTTY || fd < 0 || fd >= 1024 || arg == 0)
        return rc;
    int *bits = (int *)arg;
    switch (request) {
    case TIOCMGET: *bits = lines[fd]; return 0;
    case TIOCMSET: lines[fd] = *bits; return 0;
    case TIOCMBIS: lines[fd] |= *bits; return 0;
    case TIOCMBIC: lines[fd] &= ~*bits; return 0;
    }
    return rc;
}
