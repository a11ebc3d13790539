/*
 * Stands in for the Windows DLL entries that 001_BtLib calls, on Linux: kernel32's
 * MultiByteToWideChar, WideCharToMultiByte and lstrlenA, oleaut32's SysAllocStringLen, and the
 * msvcrt entries that libc lacks (_ismbblead, C++ new and delete). The other msvcrt entries come
 * from libc, which this library links. Built into libwbtrv32.so with btrieve.c; BtLib.dll.config
 * maps kernel32.dll, oleaut32.dll and msvcrt.dll to it. The ANSI code page is UTF-8 here, as in
 * Mono's own ANSI marshalling.
 */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>

/* UTF-8 to UTF-16. As on Windows, a too small buffer gets what fits and 0 is returned. */
int MultiByteToWideChar(unsigned cp, unsigned flags, const char *s, int n, uint16_t *w, int cw)
{
	const unsigned char *p = (const unsigned char *)s, *e;
	int o = 0;
	(void)cp; (void)flags;
	e = p + (n < 0 ? (int)strlen(s) + 1 : n);
	while (p < e) {
		unsigned c = *p++, more = c >= 0xf0 ? 3 : c >= 0xe0 ? 2 : c >= 0xc0 ? 1 : 0;
		c &= more ? 0x3f >> more : 0xff;
		for (; more && p < e; more--)
			c = c << 6 | (*p++ & 0x3f);
		if (c >= 0x10000) {
			if (cw && o + 2 > cw)
				return 0;
			if (cw) {
				w[o] = (uint16_t)(0xd800 + ((c - 0x10000) >> 10));
				w[o + 1] = (uint16_t)(0xdc00 + (c & 0x3ff));
			}
			o += 2;
		} else {
			if (cw && o + 1 > cw)
				return 0;
			if (cw)
				w[o] = (uint16_t)c;
			o++;
		}
	}
	return o;
}

/* UTF-16 to UTF-8, the same way round. */
int WideCharToMultiByte(unsigned cp, unsigned flags, const uint16_t *w, int n, char *s, int cs,
	const char *def, int *useddef)
{
	int i, o = 0, k;
	(void)cp; (void)flags; (void)def;
	if (useddef)
		*useddef = 0;
	if (n < 0)
		for (n = 0; w[n++];)
			;
	for (i = 0; i < n; i++) {
		unsigned c = w[i];
		unsigned char b[4];
		if (c >= 0xd800 && c < 0xdc00 && i + 1 < n)
			c = 0x10000 + ((c - 0xd800) << 10) + (w[++i] - 0xdc00);
		if (c < 0x80) { b[0] = (unsigned char)c; k = 1; }
		else if (c < 0x800) { b[0] = 0xc0 | c >> 6; b[1] = 0x80 | (c & 63); k = 2; }
		else if (c < 0x10000) { b[0] = 0xe0 | c >> 12; b[1] = 0x80 | (c >> 6 & 63); b[2] = 0x80 | (c & 63); k = 3; }
		else { b[0] = 0xf0 | c >> 18; b[1] = 0x80 | (c >> 12 & 63); b[2] = 0x80 | (c >> 6 & 63); b[3] = 0x80 | (c & 63); k = 4; }
		if (cs && o + k > cs)
			return 0;
		if (cs)
			memcpy(s + o, b, k);
		o += k;
	}
	return o;
}

int lstrlenA(const char *s) { return s ? (int)strlen(s) : 0; }

/* A BSTR: a 4-byte byte count, the zeroed characters, a terminator. Mono's Marshal.FreeBSTR
 * frees it with free() from 4 bytes before. */
uint16_t *SysAllocStringLen(const uint16_t *s, unsigned n)
{
	uint32_t *b = calloc(1, 4 + 2 * (size_t)n + 2);
	if (!b)
		return NULL;
	*b = 2 * n;
	if (s)
		memcpy(b + 1, s, 2 * (size_t)n);
	return (uint16_t *)(b + 1);
}

/* With UTF-8 as the code page no byte pairs with the next, and every byte of a multibyte
 * character is above the name-ending ones. */
int _ismbblead(unsigned c) { (void)c; return 0; }

/* C++ new and delete; their decorated names hold '@', which ELF takes for a version, so
 * BtLib.dll.config maps those names to these. */
void *cxx_new(unsigned n) { return malloc(n); }
void cxx_delete(void *p) { free(p); }
