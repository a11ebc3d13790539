/*
 * Stands in for the record engine's WBTRV32.dll and its one entry, BTRCALL, which 001_BtLib calls.
 * Built with winapi.c into libwbtrv32.so by 001_BtLib/src/BtLib.csproj; BtLib.dll.config maps
 * WBTRV32.dll to it. Operations: 0 Open, 1 Close, 2 Insert, 3 Update, 4 Delete, 5 GetEqual,
 * 6 GetNext, 9 GetGreaterOrEqual, 12 GetFirst, 14 Create, 19 Begin, 20 End, 21 Abort transaction
 * and 36 GetNextExtended; a lock bias (100..400) or the concurrent begin (1000) rides on the code.
 * Statuses: 1 bad operation, 2 bad file, 3 file not open, 4 key not found, 5 duplicate key, 6 bad
 * key number, 8 no current record, 9 end of file, 12 file not found, 22 data buffer too short,
 * 37 transaction already begun, 39 no transaction, 60 reject count reached, 97 buffer too small.
 * Keys and filter values are compared bytewise.
 *
 * Its own file format, kept whole in memory while open and written back after every change:
 * "BTSTUB1\n", u16 record length, u16 number of key segments, per segment {u8 key number,
 * u8 flags (1 = duplicates allowed), u16 offset, u16 length}, u32 number of records, then per
 * record {u32 position, the record}. Numbers are little-endian.
 */
#include <limits.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

#define MAXSEG 64
#define MAXFILES 256
#define PB_MAGIC 0x4f535442u

typedef struct { uint8_t key, flags; uint16_t off, len; } Seg;
typedef struct {
	char path[PATH_MAX];
	int refs, nseg, nrec, cap;
	uint16_t reclen;
	Seg seg[MAXSEG];
	uint32_t *pos, next;
	uint8_t *data;
	int saved, snrec;		/* copy taken at the first change inside a transaction */
	uint32_t *spos;
	uint8_t *sdata;
} File;
/* What the engine keeps in the caller's 128-byte position block. */
typedef struct { uint32_t magic; int32_t file; uint32_t pos; int32_t key; } Pb;

static File *files[MAXFILES];
static int intrans;

static uint16_t u16(const uint8_t *p) { return (uint16_t)(p[0] | p[1] << 8); }
static uint8_t *rec(File *f, int r) { return f->data + (size_t)r * f->reclen; }

static void fixpath(char *out, const char *in)
{
	snprintf(out, PATH_MAX, "%s", in);
	for (; *out; out++)
		if (*out == '\\')
			*out = '/';
}

static int keyof(File *f, int k, const uint8_t *r, uint8_t *out)
{
	int i, n = 0;
	for (i = 0; i < f->nseg; i++)
		if (f->seg[i].key == k) {
			if (out)
				memcpy(out + n, r + f->seg[i].off, f->seg[i].len);
			n += f->seg[i].len;
		}
	return n;
}

static int haskey(File *f, int k)
{
	int i;
	for (i = 0; i < f->nseg; i++)
		if (f->seg[i].key == k)
			return 1 + (f->seg[i].flags & 1);
	return 0;
}

static int reserve(File *f, int n)
{
	if (n <= f->cap)
		return 0;
	n += 16;
	uint32_t *p = realloc(f->pos, n * sizeof *p);
	if (p)
		f->pos = p;
	uint8_t *d = realloc(f->data, (size_t)n * f->reclen + 1);
	if (!p || !d)
		return 1;
	f->data = d;
	f->cap = n;
	return 0;
}

static int save(File *f)
{
	FILE *fp = fopen(f->path, "wb");
	uint16_t n = (uint16_t)f->nseg;
	uint32_t nrec = (uint32_t)f->nrec;
	int i, ok;
	if (!fp)
		return 2;
	ok = fwrite("BTSTUB1\n", 8, 1, fp) && fwrite(&f->reclen, 2, 1, fp) && fwrite(&n, 2, 1, fp);
	for (i = 0; ok && i < f->nseg; i++)
		ok = fwrite(&f->seg[i].key, 1, 1, fp) && fwrite(&f->seg[i].flags, 1, 1, fp)
			&& fwrite(&f->seg[i].off, 2, 1, fp) && fwrite(&f->seg[i].len, 2, 1, fp);
	ok = ok && fwrite(&nrec, 4, 1, fp);
	for (i = 0; ok && i < f->nrec; i++)
		ok = fwrite(&f->pos[i], 4, 1, fp) && (!f->reclen || fwrite(rec(f, i), f->reclen, 1, fp));
	return fclose(fp) || !ok ? 2 : 0;
}

static int load(File *f)
{
	FILE *fp = fopen(f->path, "rb");
	char magic[8];
	uint16_t n;
	uint32_t nrec;
	int i, ok;
	if (!fp)
		return 12;
	f->nrec = 0;
	f->next = 1;
	ok = fread(magic, 8, 1, fp) && !memcmp(magic, "BTSTUB1\n", 8)
		&& fread(&f->reclen, 2, 1, fp) && fread(&n, 2, 1, fp) && n <= MAXSEG;
	f->cap = 0;		/* the buffers are sized anew for this record length */
	for (i = 0; ok && i < n; i++)
		ok = fread(&f->seg[i].key, 1, 1, fp) && fread(&f->seg[i].flags, 1, 1, fp)
			&& fread(&f->seg[i].off, 2, 1, fp) && fread(&f->seg[i].len, 2, 1, fp);
	f->nseg = ok ? n : 0;
	ok = ok && fread(&nrec, 4, 1, fp) && !reserve(f, (int)nrec);
	for (i = 0; ok && i < (int)nrec; i++) {
		ok = fread(&f->pos[i], 4, 1, fp) && (!f->reclen || fread(rec(f, i), f->reclen, 1, fp));
		if (ok && f->pos[i] >= f->next)
			f->next = f->pos[i] + 1;
		f->nrec += ok;
	}
	fclose(fp);
	return ok ? 0 : 2;
}

/* Compares record r's (key k, position) with (key, pos); a NULL key stands below every key. */
static int cmpat(File *f, int k, int r, const uint8_t *key, uint32_t pos)
{
	uint8_t kb[256];
	int c, n = keyof(f, k, rec(f, r), kb);
	if (!key)
		return 1;
	if ((c = memcmp(kb, key, n)))
		return c;
	return f->pos[r] < pos ? -1 : f->pos[r] > pos;
}

static int cmprec(File *f, int k, int a, int b)
{
	uint8_t kb[256];
	keyof(f, k, rec(f, b), kb);
	return cmpat(f, k, a, kb, f->pos[b]);
}

/* The first record above (key, pos) in key k's order; a NULL key means from the start. -1 when
 * there is none. */
static int seek(File *f, int k, const uint8_t *key, uint32_t pos)
{
	int r, best = -1;
	for (r = 0; r < f->nrec; r++) {
		if (key && cmpat(f, k, r, key, pos) <= 0)
			continue;
		if (best < 0 || cmprec(f, k, r, best) < 0)
			best = r;
	}
	return best;
}

static int step(File *f, int k, int r)
{
	uint8_t kb[256];
	keyof(f, k, rec(f, r), kb);
	return seek(f, k, kb, f->pos[r]);
}

static int findpos(File *f, uint32_t pos)
{
	int r;
	for (r = 0; pos && r < f->nrec; r++)
		if (f->pos[r] == pos)
			return r;
	return -1;
}

static int dupcheck(File *f, const uint8_t *data, int self)
{
	uint8_t a[256], b[256];
	int k, r, n;
	for (k = 0; k < 128; k++) {
		if (haskey(f, k) != 1)
			continue;
		n = keyof(f, k, data, a);
		for (r = 0; r < f->nrec; r++)
			if (r != self && keyof(f, k, rec(f, r), b) && !memcmp(a, b, n))
				return 5;
	}
	return 0;
}

/* Keeps the file's records as they were before its first change in a transaction. */
static int change(File *f)
{
	if (!intrans || f->saved)
		return 0;
	f->spos = malloc(f->nrec * sizeof *f->spos + 1);
	f->sdata = malloc((size_t)f->nrec * f->reclen + 1);
	if (!f->spos || !f->sdata)
		return 2;
	memcpy(f->spos, f->pos, f->nrec * sizeof *f->spos);
	memcpy(f->sdata, f->data, (size_t)f->nrec * f->reclen);
	f->snrec = f->nrec;
	f->saved = 1;
	return 0;
}

static void endtrans(int abort)
{
	int i;
	for (i = 0; i < MAXFILES; i++) {
		File *f = files[i];
		if (!f || !f->saved)
			continue;
		if (abort && !reserve(f, f->snrec)) {
			memcpy(f->pos, f->spos, f->snrec * sizeof *f->spos);
			memcpy(f->data, f->sdata, (size_t)f->snrec * f->reclen);
			f->nrec = f->snrec;
			save(f);
		}
		free(f->spos);
		free(f->sdata);
		f->spos = NULL;
		f->sdata = NULL;
		f->saved = 0;
	}
}

static int bopen(Pb *pb, const char *name)
{
	char path[PATH_MAX], real[PATH_MAX];
	int i, slot = -1, st;
	if (!pb || !name)
		return 12;
	fixpath(path, name);
	if (!realpath(path, real))
		return 12;
	for (i = 0; i < MAXFILES; i++) {
		if (files[i] && !strcmp(files[i]->path, real))
			break;
		if (!files[i] && slot < 0)
			slot = i;
	}
	if (i == MAXFILES) {
		if (slot < 0 || !(files[slot] = calloc(1, sizeof(File))))
			return 86;
		strcpy(files[slot]->path, real);
		i = slot;
	}
	/* Read anew unless open here already, so that files made by another process are seen. */
	if (!files[i]->refs && !files[i]->saved && (st = load(files[i])))
		return st;
	files[i]->refs++;
	pb->magic = PB_MAGIC;
	pb->file = i;
	pb->pos = 0;
	pb->key = 0;
	return 0;
}

/* Data buffer: the file spec (u16 record length, u16 page size, u16 number of keys, ...; 16
 * bytes), then 16 bytes per key segment (u16 position from 1, u16 length, u16 flags: 1
 * duplicates, 16 another segment follows; byte 14 the key number). Key buffer: the path. */
static int bcreate(const uint8_t *spec, const char *name)
{
	static File f;
	const uint8_t *p = spec + 16;
	int nkeys = u16(spec + 4), k = 0;
	if (!spec || !name)
		return 1;
	memset(&f, 0, sizeof f);
	fixpath(f.path, name);
	f.reclen = u16(spec);
	for (; k < nkeys && f.nseg < MAXSEG; p += 16) {
		Seg *s = &f.seg[f.nseg++];
		s->key = p[14];
		s->flags = p[4] & 1;
		s->off = (uint16_t)(u16(p) - 1);
		s->len = u16(p + 2);
		if (!(p[4] & 16))
			k++;
	}
	return save(&f);
}

static int get(Pb *pb, File *f, int op, uint8_t *data, unsigned short *len, uint8_t *key, int k)
{
	uint8_t kb[256];
	int r = -1;
	if (op == 6) {	/* next on the key of the last get */
		int c = findpos(f, pb->pos);
		if (c < 0)
			return 8;
		k = pb->key;
		r = step(f, k, c);
	} else {
		if (k < 0 || !haskey(f, k))
			return 6;
		switch (op) {
		case 5: case 9: r = seek(f, k, key, 0); break;
		case 12: r = seek(f, k, NULL, 0); break;
		}
		if (op == 5 && r >= 0 && memcmp(kb, key, keyof(f, k, rec(f, r), kb)))
			r = -1;
	}
	if (r < 0) {
		if (op != 6)
			pb->pos = 0;
		return op == 5 ? 4 : 9;
	}
	if (*len < f->reclen)
		return 22;
	memcpy(data, rec(f, r), f->reclen);
	*len = f->reclen;
	if (key)
		keyof(f, k, rec(f, r), key);
	pb->pos = f->pos[r];
	pb->key = k;
	return 0;
}

/* Term: u8 type, u16 length, u16 offset, u8 comparison (1 =, 2 >, 3 <, 4 <>, 5 >=, 6 <=; +32 case
 * blind, +64 against another field whose u16 offset follows), u8 connector (0 end, 1 and, 2 or),
 * the value. */
static int match(const uint8_t *r, const uint8_t *t, int nterm)
{
	int i, res = 1, conn = 1;
	for (i = 0; i < nterm; i++) {
		int l = u16(t + 1), op = t[5], c, ok = 0;
		const uint8_t *v = op & 64 ? r + u16(t + 7) : t + 7;
		c = op & 32 ? strncasecmp((const char *)r + u16(t + 3), (const char *)v, l)
			: memcmp(r + u16(t + 3), v, l);
		switch (op & 7) {
		case 1: ok = c == 0; break;
		case 2: ok = c > 0; break;
		case 3: ok = c < 0; break;
		case 4: ok = c != 0; break;
		case 5: ok = c >= 0; break;
		case 6: ok = c <= 0; break;
		}
		res = i == 0 ? ok : conn == 2 ? res || ok : res && ok;
		conn = t[6];
		t += 7 + (op & 64 ? 2 : l);
	}
	return res;
}

/* Request: u16 length, "UC" (from the current record) or "EG" (from the next), u16 reject count
 * (0 no limit), u16 number of terms, the terms, u16 record count, u16 number of fields, per field
 * u16 length and u16 offset. Result: u16 count, per record u16 length, u32 position, the fields.
 * Ends at end of file with 9, after the reject count with 60, else with 0 (count reached or the
 * buffer full); the position is the last record examined. */
static int extended(Pb *pb, File *f, uint8_t *buf, unsigned short *len)
{
	uint8_t *req, *t, *x;
	int i, r, last = -1, out = 2, count = 0, rej = 0, st = 9;
	int maxrej, nterm, maxrec, nfld, size;
	if ((r = findpos(f, pb->pos)) < 0)
		return 8;
	if (*len < 8 || u16(buf) > *len || !(req = malloc(u16(buf) + 1)))
		return 22;
	memcpy(req, buf, u16(buf));
	maxrej = u16(req + 4);
	nterm = u16(req + 6);
	for (t = x = req + 8, i = 0; i < nterm; i++)
		x += 7 + (x[5] & 64 ? 2 : u16(x + 1));
	maxrec = u16(x);
	nfld = u16(x + 2);
	for (size = 0, i = 0; i < nfld; i++)
		size += u16(x + 4 + 4 * i);
	if (req[2] == 'E')
		r = step(f, pb->key, r);
	for (; r >= 0; r = step(f, pb->key, r)) {
		if (match(rec(f, r), t, nterm)) {
			if (out + 6 + size > *len) {
				st = count ? 0 : 97;
				break;
			}
			buf[out] = size & 255;
			buf[out + 1] = size >> 8;
			memcpy(buf + out + 2, &f->pos[r], 4);
			out += 6;
			for (i = 0; i < nfld; i++) {
				memcpy(buf + out, rec(f, r) + u16(x + 6 + 4 * i), u16(x + 4 + 4 * i));
				out += u16(x + 4 + 4 * i);
			}
			last = r;
			if (++count >= maxrec) {
				st = 0;
				break;
			}
		} else {
			last = r;
			if (maxrej && ++rej >= maxrej) {
				st = 60;
				break;
			}
		}
	}
	free(req);
	if (last >= 0)
		pb->pos = f->pos[last];
	buf[0] = count & 255;
	buf[1] = count >> 8;
	*len = (unsigned short)out;
	return st;
}

int BTRCALL(unsigned short op, void *posblk, void *data, unsigned short *len, void *key,
	unsigned char keylen, signed char keynum)
{
	Pb *pb = posblk;
	File *f;
	int r, st;
	(void)keylen;
	op %= 100;
	switch (op) {
	case 19:
		if (intrans)
			return 37;
		intrans = 1;
		return 0;
	case 20: case 21:
		if (!intrans)
			return 39;
		endtrans(op == 21);
		intrans = 0;
		return 0;
	case 0:
		return bopen(pb, key);
	case 14:
		return bcreate(data, key);
	}
	if (!pb || pb->magic != PB_MAGIC)
		return 3;
	f = files[pb->file];
	switch (op) {
	case 1:
		f->refs--;
		memset(pb, 0, sizeof *pb);
		return 0;
	case 2:
		if (!data || !len || *len < f->reclen)
			return 22;
		if ((st = dupcheck(f, data, -1)) || (st = change(f)))
			return st;
		if (reserve(f, f->nrec + 1))
			return 2;
		memcpy(rec(f, f->nrec), data, f->reclen);
		f->pos[f->nrec] = f->next++;
		pb->pos = f->pos[f->nrec++];
		pb->key = keynum >= 0 && haskey(f, keynum) ? keynum : 0;
		if (key && haskey(f, pb->key))
			keyof(f, pb->key, data, key);
		return save(f);
	case 3: case 4:
		if ((r = findpos(f, pb->pos)) < 0)
			return 8;
		if (op == 3 && (!data || !len || *len < f->reclen))
			return 22;
		if ((op == 3 && (st = dupcheck(f, data, r))) || (st = change(f)))
			return st;
		if (op == 3)
			memcpy(rec(f, r), data, f->reclen);
		else {
			memmove(f->pos + r, f->pos + r + 1, (f->nrec - r - 1) * sizeof *f->pos);
			memmove(rec(f, r), rec(f, r + 1), (size_t)(f->nrec - r - 1) * f->reclen);
			f->nrec--;
			pb->pos = 0;
		}
		return save(f);
	case 36:
		return data && len ? extended(pb, f, data, len) : 22;
	}
	if (op == 5 || op == 6 || op == 9 || op == 12)
		return data && len ? get(pb, f, op, data, len, key, keynum) : 22;
	return 1;
}
