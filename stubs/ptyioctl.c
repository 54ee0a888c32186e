/* Stand-in for the serial line's modem lines: loaded with LD_PRELOAD, it makes the ioctls that
 * read and set DTR and RTS succeed on a pty, which Linux answers "Inappropriate ioctl for device",
 * so that SerialPort.Open works on the socat pty linked as COM100. Every other call goes on as it is. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <stdio.h>
#include <string.h>
#include <sys/ioctl.h>
#include <unistd.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    char link[64], path[64];
    ssize_t len;
    va_list ap;
    void *arg;

    va_start(ap, request);
    arg = va_arg(ap, void *);
    va_end(ap);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    if (real_ioctl(fd, request, arg) == 0)
        return 0;
    if (errno != ENOTTY || (request != TIOCMGET && request != TIOCMSET && request != TIOCMBIS && request != TIOCMBIC))
        return -1;
    snprintf(link, sizeof link, "/proc/self/fd/%d", fd);
    len = readlink(link, path, sizeof path - 1);
    if (len < 0)
        return -1;
    path[len] = '\0';
    if (strncmp(path, "/dev/pts/", 9) != 0)
        return -1;
    if (request == TIOCMGET)
        *(int *)arg = 0;
    errno = 0;
    return 0;
}
