/* Stand-in for what a serial port has and the pseudo-terminal that DriveSim's link is lacks (no serial hardware
 * here), preloaded (LD_PRELOAD) into the program that opens the port with Mono's SerialPort:
 * - the modem lines: SerialPort reads and sets DTR/RTS when it opens a port; a pseudo-terminal refuses those ioctls
 *   with ENOTTY on this kernel, so the port would not open. They are answered as a line with DTR, RTS, CTS, DSR and CD
 *   up;
 * - parity: once set, this kernel refuses it again on a reopened pseudo-terminal (EINVAL); the line is then set
 *   without it (a pseudo-terminal has no parity to check).
 * Everything else goes through unchanged. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <termios.h>

int ioctl(int fd, unsigned long request, ...)
{
	static int (*real_ioctl)(int, unsigned long, ...);
	va_list ap;
	void *arg;
	int r;
	va_start(ap, request);
	arg = va_arg(ap, void *);
	va_end(ap);
	if (!real_ioctl) real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
	r = real_ioctl(fd, request, arg);
	if (r == -1 && errno == ENOTTY &&
	    (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC)) {
		if (request == TIOCMGET) *(int *)arg = TIOCM_DTR | TIOCM_RTS | TIOCM_CTS | TIOCM_DSR | TIOCM_CAR;
		return 0;
	}
	return r;
}

int tcsetattr(int fd, int actions, const struct termios *t)
{
	static int (*real_tcsetattr)(int, int, const struct termios *);
	struct termios plain;
	if (!real_tcsetattr) real_tcsetattr = (int (*)(int, int, const struct termios *))dlsym(RTLD_NEXT, "tcsetattr");
	if (real_tcsetattr(fd, actions, t) == 0) return 0;
	if (errno != EINVAL || !(t->c_cflag & PARENB)) return -1;
	plain = *t;
	plain.c_cflag &= ~(PARENB | PARODD);
	return real_tcsetattr(fd, actions, &plain);
}
