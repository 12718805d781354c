/*
 * ptyfix.c - stand-in for the modem lines of a serial port (LD_PRELOAD library, stubs/ptyfix).
 *
 * Mono's SerialPort.Open() reads and sets DTR/RTS through the modem-line ioctls (TIOCMGET,
 * TIOCMSET, ...). A pseudo-terminal has no modem lines, the kernel answers ENOTTY and Open()
 * throws "Inappropriate ioctl for device". The stand-in devices of stubs/Devices sit on
 * pseudo-terminal pairs made by socat, so this library answers those ioctls for
 * pseudo-terminals only: the lines are kept per file descriptor, DSR, CTS and CD read as set.
 * Every other ioctl, and every ioctl on a real serial port, goes to the C library unchanged.
 *
 * Build: cc -shared -fPIC -O2 -o libptyfix.so ptyfix.c -ldl      (build.sh does this)
 * Use:   LD_PRELOAD=/path/to/libptyfix.so mono GARRAVIO.exe      (stubs/run-with-devices.sh)
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <string.h>
#include <sys/ioctl.h>
#include <sys/stat.h>
#include <sys/sysmacros.h>
#include <linux/serial.h>

#define MAX_FD 4096
#define LINES_ON (TIOCM_DTR | TIOCM_RTS | TIOCM_CTS | TIOCM_DSR | TIOCM_CD)

static int (*real_ioctl)(int, unsigned long, void *);
static int lines[MAX_FD];      /* modem lines per descriptor, 0 = not yet used */

/* Unix98 pseudo-terminal slaves have majors 136..143, the master multiplexer is 5:2. */
static int is_pty(int fd)
{
    struct stat st;
    if (fstat(fd, &st) != 0 || !S_ISCHR(st.st_mode))
        return 0;
    unsigned int ma = major(st.st_rdev);
    return (ma >= 136 && ma <= 143) || (ma == 5 && minor(st.st_rdev) == 2);
}

static int *line_state(int fd)
{
    static int spare;
    if (fd < 0 || fd >= MAX_FD)
        return &spare;
    if (lines[fd] == 0)
        lines[fd] = LINES_ON;
    return &lines[fd];
}

int ioctl(int fd, unsigned long request, ...)
{
    va_list ap;
    va_start(ap, request);
    void *arg = va_arg(ap, void *);
    va_end(ap);

    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");

    int rc = real_ioctl(fd, request, arg);
    if (rc == 0 || (errno != ENOTTY && errno != EINVAL) || !is_pty(fd))
        return rc;

    int *st = line_state(fd);
    switch (request) {
    case TIOCMGET:
        if (arg) *(int *)arg = *st | TIOCM_CTS | TIOCM_DSR | TIOCM_CD;
        break;
    case TIOCMSET:
        if (arg) *st = *(int *)arg | TIOCM_CTS | TIOCM_DSR | TIOCM_CD;
        break;
    case TIOCMBIS:
        if (arg) *st |= *(int *)arg;
        break;
    case TIOCMBIC:
        if (arg) *st &= ~*(int *)arg;
        *st |= TIOCM_CTS | TIOCM_DSR | TIOCM_CD;
        break;
    case TIOCMIWAIT:
    case TIOCSBRK:
    case TIOCCBRK:
    case TIOCSSERIAL:
        break;
    case TIOCGSERIAL:
        if (arg) memset(arg, 0, sizeof(struct serial_struct));
        break;
    case TIOCGICOUNT:
        if (arg) memset(arg, 0, sizeof(struct serial_icounter_struct));
        break;
    default:
        return rc;            /* not a modem-line request: the C library's answer stands */
    }
    errno = 0;
    return 0;
}
