/*
 * Stand-in for the modem lines of a serial port, for Mono's SerialPort on a pseudo-terminal.
 * Loaded with LD_PRELOAD. A pty refuses TIOCMGET, TIOCMSET, TIOCMBIS and TIOCMBIC, which Mono
 * needs to open the port and to set RTS and DTR; where the fd is a terminal and the real call
 * fails, this shim keeps the lines itself and answers. Each change of RTS or DTR is handed to the
 * device stand-in as a line "RTS 1", "RTS 0", "DTR 1" or "DTR 0", written to the FIFO or file
 * named by PTY_LINES (if set and open for reading). CTS, DSR and CD always read as set.
 *
 * Build: gcc -shared -fPIC -o ptyshim.so ptyshim.c -ldl
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <fcntl.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <sys/ioctl.h>
#include <unistd.h>

static int lines = TIOCM_DTR | TIOCM_RTS;

static void report(int old, int now)
{
    const char *name = getenv("PTY_LINES");
    if (name == NULL || ((old ^ now) & (TIOCM_RTS | TIOCM_DTR)) == 0)
        return;
    int fd = open(name, O_WRONLY | O_APPEND | O_NONBLOCK);
    if (fd < 0)
        return;
    char text[16];
    int n;
    if ((old ^ now) & TIOCM_RTS) {
        n = snprintf(text, sizeof text, "RTS %d\n", (now & TIOCM_RTS) != 0);
        if (write(fd, text, n) < 0) { /* no reader: the change is dropped */ }
    }
    if ((old ^ now) & TIOCM_DTR) {
        n = snprintf(text, sizeof text, "DTR %d\n", (now & TIOCM_DTR) != 0);
        if (write(fd, text, n) < 0) { /* no reader: the change is dropped */ }
    }
    close(fd);
}

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    va_list ap;
    va_start(ap, request);
    void *arg = va_arg(ap, void *);
    va_end(ap);
    if (real_ioctl == NULL)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");

    int result = real_ioctl(fd, request, arg);
    if (result == 0 || (request != TIOCMGET && request != TIOCMSET && request != TIOCMBIS && request != TIOCMBIC))
        return result;
    int saved = errno;
    if (!isatty(fd)) {
        errno = saved;
        return result;
    }
    int *bits = arg;
    int old = lines;
    switch (request) {
    case TIOCMGET: *bits = lines | TIOCM_CTS | TIOCM_DSR | TIOCM_CD; break;
    case TIOCMSET: lines = *bits & (TIOCM_RTS | TIOCM_DTR); break;
    case TIOCMBIS: lines |= *bits & (TIOCM_RTS | TIOCM_DTR); break;
    case TIOCMBIC: lines &= ~*bits; break;
    }
    report(old, lines);
    errno = 0;
    return 0;
}
