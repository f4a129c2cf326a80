/* Part of the serial-port stand-in (serial-port.sh), preloaded with LD_PRELOAD. A pseudo-terminal
   has no modem lines, and current Linux kernels refuse the TIOCMGET ioctl on one with ENOTTY, so
   Mono's SerialPort.Open, which reads them before it sets DTR and RTS, fails there. This answers
   that refusal with "no line set" and passes every other ioctl on unchanged. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, void *);
    va_list args;
    va_start(args, request);
    void *arg = va_arg(args, void *);
    va_end(args);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    int result = real_ioctl(fd, request, arg);
    if (result == -1 && request == TIOCMGET && errno == ENOTTY) {
        *(int *)arg = 0;
        return 0;
    }
    return result;
}
