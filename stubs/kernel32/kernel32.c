/* Stand-in for the Windows serial port calls that SynthSerial.vb makes through kernel32.dll
 * (CreateFile, ReadFile, WriteFile, GetCommTimeouts, SetCommTimeouts, CloseHandle), done on a
 * Linux tty. "\\.\COM5" opens COM5 in the port folder that the System.Management stand-in lists
 * ($PRIVATO_PORTS, or privato-ports in the temp folder). The tty is put into raw mode, share
 * mode 0 keeps the port exclusive, and reads follow the Win32 COMMTIMEOUTS rules. Mono maps
 * kernel32.dll to this library through PrivaTo.exe.config. */
#include <errno.h>
#include <fcntl.h>
#include <poll.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/file.h>
#include <termios.h>
#include <time.h>
#include <unistd.h>

typedef struct {
    int32_t ReadIntervalTimeout;
    int32_t ReadTotalTimeoutMultiplier;
    int32_t ReadTotalTimeoutConstant;
    int32_t WriteTotalTimeoutMultiplier;
    int32_t WriteTotalTimeoutConstant;
} COMMTIMEOUTS;

#define MAX_HANDLES 1024
static COMMTIMEOUTS timeouts[MAX_HANDLES];

static int valid(intptr_t h) { return h >= 0 && h < MAX_HANDLES; }

static long long now_ms(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return ts.tv_sec * 1000LL + ts.tv_nsec / 1000000;
}

intptr_t CreateFile(const char *name, int32_t access, int32_t share, void *security,
                    int32_t disposition, int32_t flags, void *template_file)
{
    const char *folder = getenv("PRIVATO_PORTS");
    const char *tmp = getenv("TMPDIR");
    char path[4096];
    struct termios t;
    int fd;

    if (strncmp(name, "\\\\.\\", 4) == 0)
        name += 4;
    if (folder && *folder)
        snprintf(path, sizeof path, "%s/%s", folder, name);
    else
        snprintf(path, sizeof path, "%s/privato-ports/%s", tmp && *tmp ? tmp : "/tmp", name);
    fd = open(path, O_RDWR | O_NOCTTY);
    if (fd < 0)
        return -1;
    if (!valid(fd) || (share == 0 && flock(fd, LOCK_EX | LOCK_NB) != 0)) {
        close(fd);
        return -1;
    }
    if (tcgetattr(fd, &t) == 0) {
        cfmakeraw(&t);
        tcsetattr(fd, TCSANOW, &t);
    }
    memset(&timeouts[fd], 0, sizeof timeouts[fd]);
    return fd;
}

/* Total time-out = multiplier x bytes + constant, waiting for the first byte; after that a gap
 * longer than the interval time-out ends the read. A time-out is a success with fewer bytes. */
int32_t ReadFile(intptr_t h, unsigned char *buf, int32_t n, int32_t *nread, void *overlapped)
{
    COMMTIMEOUTS *t;
    long long total, deadline;
    int32_t got = 0;

    *nread = 0;
    if (!valid(h))
        return 0;
    t = &timeouts[h];
    total = (long long)t->ReadTotalTimeoutMultiplier * n + t->ReadTotalTimeoutConstant;
    deadline = now_ms() + total;
    while (got < n) {
        struct pollfd p = { (int)h, POLLIN, 0 };
        long long wait = -1;
        ssize_t k;
        int r;

        if (total > 0) {
            wait = deadline - now_ms();
            if (wait <= 0)
                break;
        }
        if (got > 0 && t->ReadIntervalTimeout > 0 && (wait < 0 || wait > t->ReadIntervalTimeout))
            wait = t->ReadIntervalTimeout;
        r = poll(&p, 1, (int)wait);
        if (r < 0 && errno == EINTR)
            continue;
        if (r < 0)
            return 0;
        if (r == 0) {
            if (got > 0)
                break;
            continue;
        }
        k = read((int)h, buf + got, n - got);
        if (k < 0 && (errno == EINTR || errno == EAGAIN))
            continue;
        if (k <= 0) /* the port went away */
            return 0;
        got += k;
        *nread = got;
    }
    return 1;
}

int32_t WriteFile(intptr_t h, const unsigned char *buf, int32_t n, int32_t *written, void *overlapped)
{
    *written = 0;
    while (valid(h) && *written < n) {
        ssize_t k = write((int)h, buf + *written, n - *written);
        if (k < 0 && errno == EINTR)
            continue;
        if (k <= 0)
            return 0;
        *written += k;
    }
    return valid(h);
}

int32_t GetCommTimeouts(intptr_t h, COMMTIMEOUTS *t)
{
    if (!valid(h))
        return 0;
    *t = timeouts[h];
    return 1;
}

int32_t SetCommTimeouts(intptr_t h, const COMMTIMEOUTS *t)
{
    if (!valid(h))
        return 0;
    timeouts[h] = *t;
    return 1;
}

int32_t CloseHandle(intptr_t h)
{
    return valid(h) && close((int)h) == 0;
}
