/* Stand-in for the drives' USB driver library husbd.dll (Windows, not on this machine), as 005's USB channel
 * (ChannelUsbImpl through UnsafeNativeMethods) calls it; mapped by Mono's dllmap in Draviria.ModbusComm.dll.config.
 * The device with serial number n is the stand-in drive's USB link /tmp/draviria-USBn (a pseudo-terminal that
 * DriveSim --usb USBn makes; a serial that is no number names the link as it stands). Each bulk transfer goes over
 * it as two length bytes (low first) and the bytes, so the drive sees the transfers the channel makes. The vendor
 * requests and the background bulk-in of the drive's trace have no stand-in: they fail. */
#include <errno.h>
#include <fcntl.h>
#include <poll.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <termios.h>
#include <unistd.h>

#define MAXFD 1024

/* What came from the drive and was not yet taken: whole transfers, one after another. */
static struct pending { unsigned char data[16384]; int len; } in[MAXFD];

intptr_t UsbOpen(uint16_t vendorId, uint16_t productId, const char *serial)
{
	char path[256], *end;
	long n = strtol(serial ? serial : "", &end, 10);
	struct termios t;
	int fd;
	(void)vendorId; (void)productId;
	if (serial && *serial && *end == 0) snprintf(path, sizeof path, "/tmp/draviria-USB%ld", n);
	else snprintf(path, sizeof path, "/tmp/draviria-USB%s", serial ? serial : "");
	fd = open(path, O_RDWR | O_NOCTTY);
	if (fd < 0 || fd >= MAXFD) { if (fd >= 0) close(fd); return -1; }
	if (tcgetattr(fd, &t) == 0) { cfmakeraw(&t); tcsetattr(fd, TCSANOW, &t); }
	in[fd].len = 0;
	return fd;
}

int UsbClose(intptr_t h, int reset)
{
	(void)reset;
	return close((int)h) == 0;
}

uint32_t UsbSend(intptr_t h, const unsigned char *buffer, int length, uint32_t timeout)
{
	unsigned char head[2] = { (unsigned char)length, (unsigned char)(length >> 8) };
	(void)timeout;
	if (write((int)h, head, 2) != 2) return 0;
	return write((int)h, buffer, length) == length ? (uint32_t)length : 0;
}

/* Waits up to timeout ms for bytes from the drive. A signal does not end the wait: Mono stops every thread with one
 * for its garbage collector, and a wait cut short took the reply for lost, so that the next request got it. */
static int wait_in(struct pollfd *p, int timeout)
{
	int r;
	while ((r = poll(p, 1, timeout)) < 0 && errno == EINTR) ;
	return r;
}

/* Reads what the drive sent within timeout ms (at least one whole transfer when one comes) into the pending bytes. */
static void fill(int fd, int timeout)
{
	struct pollfd p = { fd, POLLIN, 0 };
	unsigned char head[2];
	int want, got, n;
	while (wait_in(&p, timeout) > 0) {
		if (read(fd, head, 2) != 2) return;
		want = head[0] | (head[1] << 8);
		if (in[fd].len + want > (int)sizeof in[fd].data) in[fd].len = 0;
		for (got = 0; got < want; got += n) {
			p.revents = 0;
			if (wait_in(&p, 1000) <= 0 || (n = read(fd, in[fd].data + in[fd].len + got, want - got)) <= 0) return;
		}
		in[fd].len += want;
		timeout = 0;
	}
}

uint32_t UsbReceive(intptr_t h, unsigned char *buffer, int length, uint32_t timeout)
{
	struct pending *q = &in[(int)h];
	int n;
	if (q->len == 0) fill((int)h, (int)timeout);
	n = q->len < length ? q->len : length;
	memcpy(buffer, q->data, n);
	memmove(q->data, q->data + n, q->len - n);
	q->len -= n;
	return (uint32_t)n;
}

uint32_t UsbReceivedSize(intptr_t h)
{
	fill((int)h, 0);
	return (uint32_t)in[(int)h].len;
}

int UsbClearBuffer(intptr_t h)
{
	fill((int)h, 0);
	in[(int)h].len = 0;
	return 1;
}

int UsbVendorRequest(intptr_t h, unsigned char request) { (void)h; (void)request; return 0; }
int UsbBulkStart(intptr_t h) { (void)h; return 0; }
int UsbBulkStop(intptr_t h) { (void)h; return 0; }
int Husbd_BulkStart(intptr_t h) { (void)h; return 0; }
int Husbd_BulkStop(intptr_t h) { (void)h; return 0; }
