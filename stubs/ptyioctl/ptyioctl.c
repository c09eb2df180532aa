/* Stand-in for a serial port's modem lines on a pty, loaded with LD_PRELOAD. A pty has no modem
 * lines, so the TIOCMGET, TIOCMSET, TIOCMBIS and TIOCMBIC ioctls fail there with ENOTTY, and
 * Mono's SerialPort.Open fails with them. On a pty this answers them with success (TIOCMGET
 * reports carrier, DSR and CTS up); everything else goes to the real ioctl. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <unistd.h>
#include <sys/ioctl.h>
#include <termios.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    va_list ap;
    void *arg;
    int result;

    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    va_start(ap, request);
    arg = va_arg(ap, void *);
    va_end(ap);
    result = real_ioctl(fd, request, arg);
    if (result == -1 && errno == ENOTTY && isatty(fd) &&
        (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC)) {
        if (request == TIOCMGET && arg)
            *(int *)arg = TIOCM_CAR | TIOCM_DSR | TIOCM_CTS;
        errno = 0;
        return 0;
    }
    return result;
}
