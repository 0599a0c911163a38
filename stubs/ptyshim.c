/* Stands in for a serial port driver: an LD_PRELOAD library that lets Mono's SerialPort open a
 * pseudo terminal (the virtual port socat makes). On a pty the modem-line ioctls TIOCMGET,
 * TIOCMSET, TIOCMBIS, TIOCMBIC and the TIOCGSERIAL/TIOCSSERIAL calls fail with ENOTTY; here they
 * succeed, with the modem lines kept per descriptor as a real UART would keep them.
 * Build: gcc -shared -fPIC -O2 -o stubs/ptyshim.so stubs/ptyshim.c -ldl
 * Use:   LD_PRELOAD=$PWD/stubs/ptyshim.so mono TorvaRia.exe /path/to/pty */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <string.h>
#include <unistd.h>
#include <sys/ioctl.h>
#include <linux/serial.h>

#define MAXFD 1024
static int lines[MAXFD]; /* modem lines last set on each descriptor */

int ioctl(int fd, unsigned long request, ...)
{
	static int (*real_ioctl)(int, unsigned long, ...);
	va_list ap;
	void *arg;
	int r, saved;

	va_start(ap, request);
	arg = va_arg(ap, void *);
	va_end(ap);
	if (!real_ioctl)
		real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
	r = real_ioctl(fd, request, arg);
	if (r != -1 || errno != ENOTTY || fd < 0 || fd >= MAXFD)
		return r;
	saved = errno;
	if (!isatty(fd)) {
		errno = saved;
		return r;
	}
	switch (request) {
	case TIOCMGET:
		*(int *)arg = lines[fd] | TIOCM_CTS | TIOCM_DSR | TIOCM_CD;
		return 0;
	case TIOCMSET:
		lines[fd] = *(int *)arg;
		return 0;
	case TIOCMBIS:
		lines[fd] |= *(int *)arg;
		return 0;
	case TIOCMBIC:
		lines[fd] &= ~*(int *)arg;
		return 0;
	case TIOCGSERIAL:
		memset(arg, 0, sizeof(struct serial_struct));
		return 0;
	case TIOCSSERIAL:
		return 0;
	}
	errno = saved;
	return r;
}
