/*
 * Stand-in for the Windows timer calls that the program declares (winmm.dll timeGetTime,
 * Kernel32 QueryPerformanceCounter and QueryPerformanceFrequency), mapped to this library by
 * Mono's dllmap in App.config and answered from the monotonic clock.
 *
 * Preloaded (LD_PRELOAD) it also stands in for the serial line settings that a pseudo-terminal
 * lacks, so that Mono's SerialPort opens one end of a socat pair: the modem-line ioctls
 * succeed (TIOCMGET gives no lines set) when the real call fails, and a tcsetattr refused with
 * EINVAL is tried again without the parity bits. Mono's SerialPort also waits for its
 * ReadTimeout and then throws on a zero-byte read (ReadExisting with nothing pending), where
 * .NET returns at once: after a FIONREAD that found nothing on a terminal, the next poll of that
 * descriptor for input returns at once, so that the zero-byte read that follows returns empty.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <stdint.h>
#include <sys/ioctl.h>
#include <poll.h>
#include <termios.h>
#include <unistd.h>
#include <time.h>

static int64_t now_us(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return (int64_t)ts.tv_sec * 1000000 + ts.tv_nsec / 1000;
}

uint32_t timeGetTime(void) { return (uint32_t)(now_us() / 1000); }

int16_t QueryPerformanceCounter(int64_t *count) { *count = now_us(); return 1; }

int16_t QueryPerformanceFrequency(int64_t *freq) { *freq = 1000000; return 1; }

#define MAX_FDS 4096
static volatile char nothing_pending[MAX_FDS];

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
    if (request == FIONREAD && rc == 0 && fd >= 0 && fd < MAX_FDS)
        nothing_pending[fd] = *(int *)arg == 0 && isatty(fd);
    if (rc == -1 && (errno == ENOTTY || errno == EINVAL)) {
        switch (request) {
        case TIOCMGET:
            *(int *)arg = 0;
            return 0;
        case TIOCMSET: case TIOCMBIS: case TIOCMBIC:
            return 0;
        }
    }
    return rc;
}

int tcsetattr(int fd, int actions, const struct termios *t)
{
    static int (*real_tcsetattr)(int, int, const struct termios *);
    if (!real_tcsetattr)
        real_tcsetattr = (int (*)(int, int, const struct termios *))dlsym(RTLD_NEXT, "tcsetattr");
    int rc = real_tcsetattr(fd, actions, t);
    if (rc == -1 && errno == EINVAL) {
        struct termios plain = *t;
        plain.c_cflag &= ~(PARENB | PARODD | CMSPAR);
        rc = real_tcsetattr(fd, actions, &plain);
    }
    return rc;
}

int poll(struct pollfd *fds, nfds_t nfds, int timeout)
{
    static int (*real_poll)(struct pollfd *, nfds_t, int);
    if (!real_poll)
        real_poll = (int (*)(struct pollfd *, nfds_t, int))dlsym(RTLD_NEXT, "poll");
    if (nfds == 1 && fds[0].fd >= 0 && fds[0].fd < MAX_FDS && nothing_pending[fds[0].fd]
        && (fds[0].events & POLLIN)) {
        nothing_pending[fds[0].fd] = 0;
        real_poll(fds, 1, 0);
        fds[0].revents |= POLLIN;
        return 1;
    }
    return real_poll(fds, nfds, timeout);
}
