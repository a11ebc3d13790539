/*
 * btload: makes the dictionary (FILE.DDF, FIELD.DDF, INDEX.DDF) and the data files of the record
 * engine's stand-in (btrieve.c, linked in) in a folder from a plain text definition, and loads
 * rows into them. Stands in for the tools that made the real dictionary and data.
 *
 *   btload DEFINITION FOLDER [ROWS...]
 *
 * Definition (see db/btrieve.def): "TABLE name [file]" starts a table (file: name.DAT); then lines
 * of "field width" pairs in record order; "KEY nameKEYnn [DUP] field..." names index nn and its
 * segments. '#' starts a comment. All fields are strings (type 0), blank-padded.
 * Rows: one a line, "TABLE|field=value|field=value..."; fields not given are blank.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

int BTRCALL(unsigned short op, void *posblk, void *data, unsigned short *len, void *key,
	unsigned char keylen, signed char keynum);

typedef struct { char name[21]; int off, size; } Field;
typedef struct { char name[21]; int number, dup, nseg, seg[32]; } Key;
typedef struct {
	char name[21], file[65];
	int nfield, nkey, reclen;
	Field field[256];
	Key key[32];
	char pb[128];
} Table;

static Table tables[64];
static int ntable;
static char dir[4096];

static void die(const char *what, const char *detail, int line)
{
	fprintf(stderr, "btload: %s: %s (line %d)\n", what, detail, line);
	exit(1);
}

static int findfield(Table *t, const char *name)
{
	int i;
	for (i = 0; i < t->nfield; i++)
		if (!strcmp(t->field[i].name, name))
			return i;
	return -1;
}

static void put16(unsigned char *p, int v) { p[0] = v & 255; p[1] = v >> 8 & 255; }

static void padcpy(unsigned char *p, const char *s, int n)
{
	int l = (int)strlen(s);
	memset(p, ' ', n);
	memcpy(p, s, l < n ? l : n);
}

static char *path(const char *file)
{
	static char buf[8192];
	snprintf(buf, sizeof buf, "%s/%s", dir, file);
	return buf;
}

/* Creates a file: segs holds {position from 0, length, flags, key number} per segment. */
static void create(const char *file, int reclen, int nkeys, int nseg, const int (*segs)[4])
{
	unsigned char spec[16 + 16 * 64] = {0};
	int i, st;
	put16(spec, reclen);
	put16(spec + 2, 4096);
	put16(spec + 4, nkeys);
	for (i = 0; i < nseg; i++) {
		unsigned char *k = spec + 16 + 16 * i;
		put16(k, segs[i][0] + 1);
		put16(k + 2, segs[i][1]);
		put16(k + 4, segs[i][2]);
		k[14] = (unsigned char)segs[i][3];
	}
	if ((st = BTRCALL(14, NULL, spec, NULL, path(file), 255, 0)))
		die("cannot create", path(file), st);
}

static void openfile(char *pb, const char *file)
{
	unsigned short len = 1;
	int st;
	if ((st = BTRCALL(0, pb, "", &len, path(file), 255, 0)))
		die("cannot open", path(file), st);
}

static void insert(char *pb, void *rec, int reclen, const char *what)
{
	unsigned short len = (unsigned short)reclen;
	char key[256];
	int st;
	if ((st = BTRCALL(2, pb, rec, &len, key, 255, 0))) {
		fprintf(stderr, "btload: insert into %s: status %d\n", what, st);
		exit(1);
	}
}

static void readdef(const char *file)
{
	FILE *fp = fopen(file, "r");
	char line[4096], *tok, *c;
	int n = 0;
	Table *t = NULL;
	if (!fp)
		die("cannot read", file, 0);
	while (fgets(line, sizeof line, fp)) {
		n++;
		if ((c = strchr(line, '#')))
			*c = 0;
		if (!(tok = strtok(line, " \t\r\n")))
			continue;
		if (!strcmp(tok, "TABLE")) {
			if (ntable == 64 || !(tok = strtok(NULL, " \t\r\n")) || strlen(tok) > 20)
				die("bad TABLE", file, n);
			t = &tables[ntable++];
			strcpy(t->name, tok);
			tok = strtok(NULL, " \t\r\n");
			snprintf(t->file, sizeof t->file, "%s%s", tok ? tok : t->name, tok ? "" : ".DAT");
		} else if (!t) {
			die("no TABLE before", tok, n);
		} else if (!strcmp(tok, "KEY")) {
			Key *k = &t->key[t->nkey++];
			int len = 0;
			tok = strtok(NULL, " \t\r\n");
			if (t->nkey > 32 || !tok || strlen(tok) > 20 || strlen(tok) < 3)
				die("bad KEY", file, n);
			strcpy(k->name, tok);
			k->number = atoi(tok + strlen(tok) - 2);
			while ((tok = strtok(NULL, " \t\r\n"))) {
				if (!strcmp(tok, "DUP")) {
					k->dup = 1;
					continue;
				}
				if (k->nseg == 32 || (k->seg[k->nseg] = findfield(t, tok)) < 0)
					die("bad key field", tok, n);
				len += t->field[k->seg[k->nseg++]].size;
			}
			if (!k->nseg || len > 255)
				die("bad KEY", k->name, n);
		} else {
			for (; tok; tok = strtok(NULL, " \t\r\n")) {
				Field *f = &t->field[t->nfield];
				char *w = strtok(NULL, " \t\r\n");
				if (t->nfield == 256 || strlen(tok) > 20 || !w || atoi(w) <= 0)
					die("bad field", tok, n);
				strcpy(f->name, tok);
				f->size = atoi(w);
				f->off = t->reclen;
				t->reclen += f->size;
				t->nfield++;
			}
		}
	}
	fclose(fp);
}

static void makefiles(void)
{
	static const int filekey[1][4] = {{0, 2, 1, 0}}, fieldkey[1][4] = {{2, 2, 1, 0}}, indexkey[1][4] = {{0, 2, 1, 0}};
	char pbfile[128] = {0}, pbfield[128] = {0}, pbindex[128] = {0};
	int i, j, p, id = 1;
	create("FILE.DDF", 97, 1, 1, filekey);
	create("FIELD.DDF", 32, 1, 1, fieldkey);
	create("INDEX.DDF", 10, 1, 1, indexkey);
	openfile(pbfile, "FILE.DDF");
	openfile(pbfield, "FIELD.DDF");
	openfile(pbindex, "INDEX.DDF");
	for (i = 0; i < ntable; i++) {
		Table *t = &tables[i];
		unsigned char rec[97] = {0};
		int segs[32 * 32][4], nseg = 0, first = id;
		put16(rec, i + 1);
		padcpy(rec + 2, t->name, 20);
		padcpy(rec + 22, t->file, 64);
		insert(pbfile, rec, 97, "FILE.DDF");
		for (j = 0; j < t->nfield + t->nkey; j++) {
			unsigned char fr[32] = {0};
			int isfield = j < t->nfield;
			put16(fr, id++);
			put16(fr + 2, i + 1);
			padcpy(fr + 4, isfield ? t->field[j].name : t->key[j - t->nfield].name, 20);
			fr[24] = isfield ? 0 : 255;
			put16(fr + 25, isfield ? t->field[j].off : t->key[j - t->nfield].number);
			put16(fr + 27, isfield ? t->field[j].size : 0);
			insert(pbfield, fr, 32, "FIELD.DDF");
		}
		for (j = 0; j < t->nkey; j++) {
			Key *k = &t->key[j];
			for (p = 0; p < k->nseg; p++) {
				unsigned char ir[10] = {0};
				int flags = k->dup | (p + 1 < k->nseg ? 16 : 0);
				put16(ir, i + 1);
				put16(ir + 2, first + k->seg[p]);
				put16(ir + 4, k->number);
				put16(ir + 6, p);
				put16(ir + 8, flags);
				insert(pbindex, ir, 10, "INDEX.DDF");
				segs[nseg][0] = t->field[k->seg[p]].off;
				segs[nseg][1] = t->field[k->seg[p]].size;
				segs[nseg][2] = flags;
				segs[nseg++][3] = k->number;
			}
		}
		create(t->file, t->reclen, t->nkey, nseg, (const int (*)[4])segs);
	}
}

static void loadrows(const char *file)
{
	FILE *fp = fopen(file, "r");
	char line[65536], *tok, *eq;
	unsigned char rec[65536];
	int n = 0, i, f;
	if (!fp)
		die("cannot read", file, 0);
	while (fgets(line, sizeof line, fp)) {
		Table *t = NULL;
		n++;
		line[strcspn(line, "\r\n")] = 0;
		if (line[0] == '#' || !(tok = strtok(line, "|")) || !*tok)
			continue;
		for (i = 0; i < ntable; i++)
			if (!strcmp(tables[i].name, tok))
				t = &tables[i];
		if (!t)
			die("unknown table", tok, n);
		memset(rec, ' ', t->reclen);
		while ((tok = strtok(NULL, "|"))) {
			if (!(eq = strchr(tok, '=')))
				die("no field=value", tok, n);
			*eq++ = 0;
			if ((f = findfield(t, tok)) < 0 || (int)strlen(eq) > t->field[f].size)
				die("unknown field or value too long", tok, n);
			memcpy(rec + t->field[f].off, eq, strlen(eq));
		}
		if (!t->pb[0] && !t->pb[1])
			openfile(t->pb, t->file);
		insert(t->pb, rec, t->reclen, t->name);
	}
	fclose(fp);
}

int main(int argc, char **argv)
{
	int i;
	if (argc < 3) {
		fprintf(stderr, "usage: btload DEFINITION FOLDER [ROWS...]\n");
		return 2;
	}
	snprintf(dir, sizeof dir, "%s", argv[2]);
	mkdir(dir, 0777);
	readdef(argv[1]);
	makefiles();
	for (i = 3; i < argc; i++)
		loadrows(argv[i]);
	return 0;
}
