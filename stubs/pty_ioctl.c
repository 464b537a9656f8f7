/*
 * Stand-in for a real serial port's modem-control lines, loaded with LD_PRELOAD.
 *
 * Mono's SerialPort sets DTR and RTS when it opens a port, and a pseudo-terminal refuses those
 * requests (ENOTTY), so the port would not open. This wraps ioctl: where TIOCMGET or TIOCMSET
 * fails with ENOTTY, it answers success, TIOCMGET reporting no lines set.
 *
 * Build: gcc -shared -fPIC -o stubs/pty_ioctl.so stubs/pty_ioctl.c -ldl
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, void *);
    va_list args;
    void *argument;
    int result;

    va_start(args, request);
    argument = va_arg(args, void *);
    va_end(args);

    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    result = real_ioctl(fd, request, argument);
    if (result == -1 && errno == ENOTTY && (request == TIOCMGET || request == TIOCMSET)) {
        if (request == TIOCMGET)
            *(int *)argument = 0;
        errno = 0;
        return 0;
    }
    return result;
}
