/* Stand-in for the Windows DLL kernel32 (not on this machine): the functions the parts call through DllImport or
 * Declare, mapped by Mono's dllmap in each assembly's .dll.config. Strings arrive as UTF-16 (CharSet.Unicode). */
#include <stdint.h>
#include <stdio.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

typedef uint16_t wchar16;

static void to_utf8(const wchar16 *w, char *out, size_t size)
{
	size_t n = 0;
	for (; w && *w && n + 4 < size; w++) {
		unsigned c = *w;
		if (c < 0x80) out[n++] = (char)c;
		else if (c < 0x800) { out[n++] = 0xC0 | (c >> 6); out[n++] = 0x80 | (c & 0x3F); }
		else { out[n++] = 0xE0 | (c >> 12); out[n++] = 0x80 | ((c >> 6) & 0x3F); out[n++] = 0x80 | (c & 0x3F); }
	}
	out[n] = 0;
}

/* Copies UTF-8 text into the caller's UTF-16 buffer of size characters; returns the characters copied. */
static int to_utf16(const char *s, wchar16 *out, int size)
{
	int n = 0;
	const unsigned char *p = (const unsigned char *)s;
	while (*p && n < size - 1) {
		unsigned c = *p++;
		if (c >= 0xE0 && p[0] && p[1]) { c = ((c & 0x0F) << 12) | ((p[0] & 0x3F) << 6) | (p[1] & 0x3F); p += 2; }
		else if (c >= 0xC0 && p[0]) { c = ((c & 0x1F) << 6) | (p[0] & 0x3F); p++; }
		out[n++] = (wchar16)c;
	}
	if (size > 0) out[n] = 0;
	return n;
}

static char *trim(char *s)
{
	char *e;
	while (isspace((unsigned char)*s)) s++;
	e = s + strlen(s);
	while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
	return s;
}

/* Reads key of section from an ini file; the default when the file, section or key is missing. */
int GetPrivateProfileStringW(const wchar16 *app, const wchar16 *key, const wchar16 *def, wchar16 *ret, int size,
	const wchar16 *file)
{
	char section[256], name[256], path[1024], line[2048], value[2048] = "", *p;
	int in_section = 0, found = 0;
	FILE *f;
	to_utf8(app, section, sizeof section);
	to_utf8(key, name, sizeof name);
	to_utf8(file, path, sizeof path);
	for (p = path; *p; p++) if (*p == '\\') *p = '/';
	if ((f = fopen(path, "r")) != NULL) {
		while (!found && fgets(line, sizeof line, f)) {
			p = trim(line);
			if (*p == '[') {
				char *end = strchr(p, ']');
				if (end) *end = 0;
				in_section = strcasecmp(trim(p + 1), section) == 0;
			} else if (in_section && (p = strchr(line, '=')) != NULL) {
				*p = 0;
				if (strcasecmp(trim(line), name) == 0) {
					char *v = trim(p + 1);
					size_t n = strlen(v);
					if (n >= 2 && (v[0] == '"' || v[0] == '\'') && v[n - 1] == v[0]) { v[n - 1] = 0; v++; }
					strcpy(value, v);
					found = 1;
				}
			}
		}
		fclose(f);
	}
	if (!found) to_utf8(def, value, sizeof value);
	return to_utf16(value, ret, size);
}

/* The serial port functions of part 004's Connection (Declare Auto: the plain name is found first; the A and W
 * names are there too). "COMn" and "\\.\COMn" open the pseudo-terminal /tmp/draviria-COMn that the stand-in drive
 * (stubs/DriveSim) links there. A handle is the file descriptor; the timeouts are kept per handle as SetCommTimeouts
 * gives them and ReadFile waits as Windows does: multiplier * bytes + constant in all, the interval between bytes. */
#include <fcntl.h>
#include <errno.h>
#include <poll.h>
#include <stdlib.h>
#include <termios.h>
#include <time.h>
#include <unistd.h>

typedef struct {
	uint32_t DCBlength, BaudRate, fBitFields;
	uint16_t wReserved, XonLim, XoffLim;
	uint8_t ByteSize, Parity, StopBits, XonChar, XoffChar, ErrorChar, EofChar, EvtChar;
	uint16_t wReserved1;
} DCB;

typedef struct {
	uint32_t ReadIntervalTimeout, ReadTotalTimeoutMultiplier, ReadTotalTimeoutConstant,
		WriteTotalTimeoutMultiplier, WriteTotalTimeoutConstant;
} COMMTIMEOUTS;

#define MAX_HANDLES 1024
static COMMTIMEOUTS timeouts[MAX_HANDLES];

static int64_t now_ms(void)
{
	struct timespec ts;
	clock_gettime(CLOCK_MONOTONIC, &ts);
	return (int64_t)ts.tv_sec * 1000 + ts.tv_nsec / 1000000;
}

static intptr_t open_port(const char *name)
{
	char path[1024];
	const char *com = strstr(name, "COM");
	int fd;
	if (com == NULL) com = strstr(name, "com");
	if (com != NULL) snprintf(path, sizeof path, "/tmp/draviria-COM%s", com + 3);
	else snprintf(path, sizeof path, "%s", name);
	fd = open(path, O_RDWR | O_NOCTTY);
	if (fd < 0 || fd >= MAX_HANDLES) {
		if (fd >= 0) close(fd);
		return -1;
	}
	memset(&timeouts[fd], 0, sizeof timeouts[fd]);
	return fd;
}

intptr_t CreateFileA(const char *name, uint32_t access, uint32_t share, void *security, uint32_t disposition,
	uint32_t flags, intptr_t templ)
{
	return open_port(name);
}

intptr_t CreateFileW(const wchar16 *name, uint32_t access, uint32_t share, void *security, uint32_t disposition,
	uint32_t flags, intptr_t templ)
{
	char path[1024];
	to_utf8(name, path, sizeof path);
	return open_port(path);
}

/* The plain name takes either form: a second byte of 0 marks UTF-16. */
intptr_t CreateFile(const char *name, uint32_t access, uint32_t share, void *security, uint32_t disposition,
	uint32_t flags, intptr_t templ)
{
	if (name != NULL && name[0] != 0 && name[1] == 0) return CreateFileW((const wchar16 *)name, access, share, security, disposition, flags, templ);
	return open_port(name);
}

static speed_t speed_of(uint32_t baud)
{
	switch (baud) {
	case 1200: return B1200; case 2400: return B2400; case 4800: return B4800; case 9600: return B9600;
	case 19200: return B19200; case 38400: return B38400; case 57600: return B57600; default: return B115200;
	}
}

int GetCommState(intptr_t h, DCB *dcb)
{
	struct termios t;
	if (tcgetattr((int)h, &t) != 0) return 0;
	dcb->DCBlength = sizeof *dcb;
	dcb->ByteSize = (t.c_cflag & CSIZE) == CS7 ? 7 : 8;
	dcb->Parity = (t.c_cflag & PARENB) ? ((t.c_cflag & PARODD) ? 1 : 2) : 0;
	dcb->StopBits = (t.c_cflag & CSTOPB) ? 2 : 0;
	return 1;
}

/* Raw 8-bit line with the rate, data bits, parity (0 none, 1 odd, 2 even) and stop bits (0 one, 2 two) given. */
int SetCommState(intptr_t h, DCB *dcb)
{
	struct termios t;
	if (tcgetattr((int)h, &t) != 0) return 0;
	cfmakeraw(&t);
	cfsetispeed(&t, speed_of(dcb->BaudRate));
	cfsetospeed(&t, speed_of(dcb->BaudRate));
	t.c_cflag &= ~(CSIZE | PARENB | PARODD | CSTOPB);
	t.c_cflag |= (dcb->ByteSize == 7 ? CS7 : CS8) | CLOCAL | CREAD;
	if (dcb->Parity == 1) t.c_cflag |= PARENB | PARODD;
	if (dcb->Parity == 2) t.c_cflag |= PARENB;
	if (dcb->StopBits == 2) t.c_cflag |= CSTOPB;
	t.c_cc[VMIN] = 0;
	t.c_cc[VTIME] = 0;
	if (tcsetattr((int)h, TCSANOW, &t) == 0) return 1;
	/* A pseudo-terminal has no parity; once set, this kernel refuses it again on a reopened one. */
	t.c_cflag &= ~(PARENB | PARODD);
	return tcsetattr((int)h, TCSANOW, &t) == 0;
}

int GetCommTimeouts(intptr_t h, COMMTIMEOUTS *t)
{
	if (h < 0 || h >= MAX_HANDLES) return 0;
	*t = timeouts[h];
	return 1;
}

int SetCommTimeouts(intptr_t h, COMMTIMEOUTS *t)
{
	if (h < 0 || h >= MAX_HANDLES) return 0;
	timeouts[h] = *t;
	return 1;
}

int ReadFile(intptr_t h, uint8_t *buffer, uint32_t count, uint32_t *read_count, void *overlapped)
{
	COMMTIMEOUTS t;
	int64_t deadline, last;
	uint32_t got = 0;
	int total, endless;
	if (h < 0 || h >= MAX_HANDLES) return 0;
	t = timeouts[h];
	total = t.ReadTotalTimeoutMultiplier != 0 || t.ReadTotalTimeoutConstant != 0;
	endless = !total && t.ReadIntervalTimeout == 0;
	last = now_ms();
	deadline = last + (int64_t)t.ReadTotalTimeoutMultiplier * count + t.ReadTotalTimeoutConstant;
	while (got < count) {
		struct pollfd p = { (int)h, POLLIN, 0 };
		int64_t now = now_ms(), wait = total ? deadline - now : 3600000;
		ssize_t n;
		if (got > 0 && t.ReadIntervalTimeout > 0 && last + t.ReadIntervalTimeout - now < wait)
			wait = last + t.ReadIntervalTimeout - now;
		if (!endless && wait <= 0) break;
		int r = poll(&p, 1, endless ? -1 : (int)wait);
		/* A signal (Mono's garbage collector stops threads with one) does not end the wait. */
		if (r < 0 && errno == EINTR) continue;
		if (r <= 0) break;
		n = read((int)h, buffer + got, count - got);
		if (n <= 0) break;
		got += (uint32_t)n;
		last = now_ms();
	}
	if (read_count) *read_count = got;
	return 1;
}

int WriteFile(intptr_t h, const uint8_t *buffer, uint32_t count, uint32_t *written, void *overlapped)
{
	uint32_t done = 0;
	while (done < count) {
		ssize_t n = write((int)h, buffer + done, count - done);
		if (n <= 0) break;
		done += (uint32_t)n;
	}
	if (written) *written = done;
	return done == count;
}

int CloseHandle(intptr_t h)
{
	return close((int)h) == 0;
}

int GetCommStateA(intptr_t h, DCB *d) __attribute__((alias("GetCommState")));
int GetCommStateW(intptr_t h, DCB *d) __attribute__((alias("GetCommState")));
int SetCommStateA(intptr_t h, DCB *d) __attribute__((alias("SetCommState")));
int SetCommStateW(intptr_t h, DCB *d) __attribute__((alias("SetCommState")));
int GetCommTimeoutsA(intptr_t h, COMMTIMEOUTS *t) __attribute__((alias("GetCommTimeouts")));
int GetCommTimeoutsW(intptr_t h, COMMTIMEOUTS *t) __attribute__((alias("GetCommTimeouts")));
int SetCommTimeoutsA(intptr_t h, COMMTIMEOUTS *t) __attribute__((alias("SetCommTimeouts")));
int SetCommTimeoutsW(intptr_t h, COMMTIMEOUTS *t) __attribute__((alias("SetCommTimeouts")));
int ReadFileA(intptr_t h, uint8_t *b, uint32_t c, uint32_t *r, void *o) __attribute__((alias("ReadFile")));
int ReadFileW(intptr_t h, uint8_t *b, uint32_t c, uint32_t *r, void *o) __attribute__((alias("ReadFile")));
int WriteFileA(intptr_t h, const uint8_t *b, uint32_t c, uint32_t *w, void *o) __attribute__((alias("WriteFile")));
int WriteFileW(intptr_t h, const uint8_t *b, uint32_t c, uint32_t *w, void *o) __attribute__((alias("WriteFile")));
int CloseHandleA(intptr_t h) __attribute__((alias("CloseHandle")));
int CloseHandleW(intptr_t h) __attribute__((alias("CloseHandle")));
