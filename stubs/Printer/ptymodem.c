/* Stand-in for the serial line of the Bluetooth label printer (COM2 on the handheld), with
 * printer.sh: a pseudo-terminal stands for the port, and this library, preloaded
 * (LD_PRELOAD) into the program that prints, answers the modem-line requests that a
 * pseudo-terminal refuses (DTR/RTS state, kept per descriptor). As a handheld's COM port, the
 * port is exclusive: while one descriptor of the program holds it, opening it again is refused
 * (EBUSY) when that second descriptor sets its lines. Other requests go through unchanged. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <fcntl.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <sys/stat.h>

#define MAXFD 1024
static int lines[MAXFD];
static dev_t held[MAXFD];

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real)(int, unsigned long, ...);
    va_list ap;
    va_start(ap, request);
    void *arg = va_arg(ap, void *);
    va_end(ap);
    if (!real) real = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    int rc = real(fd, request, arg);
    if (rc != -1 || errno != ENOTTY || fd < 0 || fd >= MAXFD) return rc;
    if (request != TIOCMGET && request != TIOCMSET && request != TIOCMBIS && request != TIOCMBIC) return rc;
    struct stat st;
    if (fstat(fd, &st) != 0 || !S_ISCHR(st.st_mode)) return rc;
    if (held[fd] != st.st_rdev) {
        for (int other = 0; other < MAXFD; other++) {
            struct stat os;
            if (other != fd && held[other] == st.st_rdev && fcntl(other, F_GETFD) != -1 &&
                fstat(other, &os) == 0 && os.st_rdev == st.st_rdev) {
                errno = EBUSY;
                return -1;
            }
        }
        held[fd] = st.st_rdev;
        lines[fd] = 0;
    }
    int *bits = arg;
    if (request == TIOCMGET) *bits = lines[fd];
    else if (request == TIOCMSET) lines[fd] = *bits;
    else if (request == TIOCMBIS) lines[fd] |= *bits;
    else lines[fd] &= ~*bits;
    return 0;
}
