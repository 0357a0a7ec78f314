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
