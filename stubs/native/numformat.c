/* Stand-in for numformat.dll (a Windows DLL, not on this machine): formats a number with a C printf display format
 * (as the FDT parameter documents give it), for 012's Parameter through DllImport, mapped by Mono's dllmap.
 * Strings arrive as UTF-16 (CharSet.Unicode); the BOOL result is 4 bytes. */
#include <stdint.h>
#include <stdio.h>
#include <string.h>

typedef uint16_t wchar16;

static int narrow(const wchar16 *w, char *out, size_t size)
{
	size_t n = 0;
	for (; w && *w; w++) {
		if (*w > 0x7F || n + 1 >= size) return 0;
		out[n++] = (char)*w;
	}
	out[n] = 0;
	return 1;
}

static int widen(const char *s, wchar16 *out, uint32_t size, int written)
{
	int i;
	if (written < 0 || (uint32_t)written >= size) return 0;
	for (i = 0; i <= written; i++) out[i] = (unsigned char)s[i];
	return 1;
}

/* The format with its one integer conversion widened to 64 bits ("%5d" -> "%5lld"). */
static int widen_integer(const char *format, char *out, size_t size)
{
	const char *p = strchr(format, '%');
	size_t n;
	if (!p) return 0;
	p++;
	while (*p && strchr("-+ #0123456789.", *p)) p++;
	while (*p && strchr("hlLqjzt", *p)) p++;
	if (!*p || !strchr("diouxX", *p)) return 0;
	n = (size_t)(p - format);
	if (n + strlen(p) + 3 > size) return 0;
	memcpy(out, format, n);
	while (n > 0 && strchr("hlLqjzt", out[n - 1])) n--;
	strcpy(out + n, "ll");
	strcat(out, p);
	return 1;
}

int FormatInt64(wchar16 *dst, uint32_t size, const wchar16 *format, int64_t value)
{
	char f[256], f64[260], buf[512];
	if (!narrow(format, f, sizeof f) || !widen_integer(f, f64, sizeof f64)) return 0;
	return widen(buf, dst, size, snprintf(buf, sizeof buf, f64, (long long)value));
}

int FormatDouble(wchar16 *dst, uint32_t size, const wchar16 *format, double value)
{
	char f[256], buf[512];
	const char *p;
	if (!narrow(format, f, sizeof f) || !(p = strchr(f, '%'))) return 0;
	p++;
	while (*p && strchr("-+ #0123456789.l", *p)) p++;
	if (!*p || !strchr("eEfFgGaA", *p)) return 0;
	return widen(buf, dst, size, snprintf(buf, sizeof buf, f, value));
}
