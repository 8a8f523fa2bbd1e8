/*
 * A stand-in for a serial port's modem lines, loaded with LD_PRELOAD into the listener's Mono
 * process. A pseudo-terminal has no modem lines, and the kernel answers ENOTTY to TIOCMGET,
 * TIOCMSET, TIOCMBIS and TIOCMBIC on one, which Mono's SerialPort takes as a failure to open or
 * to set DTR and RTS. For a terminal that answers so, this library reports those four as done,
 * with all lines up; every other call goes to the real ioctl unchanged.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <unistd.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, void *);
    int result, saved;
    void *arg;
    va_list args;

    va_start(args, request);
    arg = va_arg(args, void *);
    va_end(args);

    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    result = real_ioctl(fd, request, arg);
    if (result == -1 && errno == ENOTTY
        && (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC)) {
        saved = errno;
        if (!isatty(fd)) {
            errno = saved;
            return result;
        }
        if (request == TIOCMGET)
            *(int *)arg = TIOCM_DTR | TIOCM_RTS | TIOCM_CTS | TIOCM_DSR | TIOCM_CD;
        return 0;
    }
    return result;
}
