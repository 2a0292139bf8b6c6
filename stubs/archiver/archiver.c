/* Stands in for the Windows archiver DLLs UNLHA32.DLL, UNZIP32.DLL, 7-ZIP32.DLL, UNRAR32.DLL and
   ZIP32J.DLL: only the entry points the program calls, with the switches it passes. Reading and
   zip/7z writing go through libarchive; LZH is written by jlha (jlha-utils). Paths and names are
   UTF-8; "\" in paths becomes "/". Handles are small integers. */
#define _GNU_SOURCE
#include <archive.h>
#include <archive_entry.h>
#include <ctype.h>
#include <dirent.h>
#include <fcntl.h>
#include <locale.h>
#include <pthread.h>
#include <spawn.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <sys/wait.h>
#include <time.h>
#include <unistd.h>

extern char **environ;

typedef struct { /* Arc.INDIVIDUALINFO, ANSI, default packing */
	uint32_t dwOriginalSize, dwCompressedSize, dwCRC, uFlag, uOSType;
	uint16_t wRatio, wDate, wTime;
	char szFileName[513], dummy1[3], szAttribute[8], szMode[8];
} INDIVIDUALINFO;
_Static_assert(sizeof(INDIVIDUALINFO) == 560, "INDIVIDUALINFO layout");

/* ---- command line: "x -hide "arc" "dir\" *.*" ---- */
typedef struct { char *buf, *cmd, *sw[16], *arg[64]; int nsw, narg; } Cmd;

static void parse(const char *s, Cmd *c)
{
	memset(c, 0, sizeof *c);
	char *o = c->buf = malloc(strlen(s) + 1);
	for (int first = 1; *s; first = 0) {
		while (*s == ' ' || *s == '\t') s++;
		if (!*s) break;
		int q = *s == '"';
		char *t = o;
		if (q) s++;
		while (*s && (q ? *s != '"' : *s != ' ' && *s != '\t')) { *o++ = *s == '\\' ? '/' : *s; s++; }
		if (q && *s) s++;
		*o++ = 0;
		if (!q && *t == '-') { if (c->nsw < 16) c->sw[c->nsw++] = t; }
		else if (!q && first) c->cmd = t;
		else if (c->narg < 64) c->arg[c->narg++] = t;
	}
}

static const char *sw(Cmd *c, const char *p) /* text after switch prefix p, or NULL */
{
	for (int i = 0; i < c->nsw; i++)
		if (!strncmp(c->sw[i], p, strlen(p))) return c->sw[i] + strlen(p);
	return NULL;
}

static int match(const char *p, const char *s) /* ?, *, no case; "*.*" is everything */
{
	if (!strcmp(p, "*.*")) return 1;
	for (; *p; p++, s++) {
		if (*p == '*') { for (;; s++) { if (match(p + 1, s)) return 1; if (!*s) return 0; } }
		if (!*s || (*p != '?' && tolower((unsigned char)*p) != tolower((unsigned char)*s))) return 0;
	}
	return !*s;
}

static void slash(char *s) { for (; *s; s++) if (*s == '\\') *s = '/'; }

static struct archive *rd(const char *f)
{
	struct archive *a = archive_read_new();
	archive_read_support_filter_all(a);
	archive_read_support_format_all(a);
	archive_read_set_options(a, "hdrcharset=CP932"); /* names without a UTF-8 mark: the Windows ANSI page */
	char *p = strdup(f);
	slash(p);
	if (archive_read_open_filename(a, p, 65536) != ARCHIVE_OK) { archive_read_free(a); a = NULL; }
	free(p);
	return a;
}

static const char *nm(struct archive_entry *e)
{
	const char *n = archive_entry_pathname(e);
	return n ? n : "";
}

static int next(struct archive *a, struct archive_entry **e)
{
	int r = archive_read_next_header(a, e);
	return r == ARCHIVE_OK || r == ARCHIVE_WARN;
}

static int wanted(Cmd *c, int from, struct archive_entry *e) /* entry matches arg[from..] */
{
	char n[1024];
	snprintf(n, sizeof n, "%s", nm(e));
	slash(n);
	for (int i = from; i < c->narg; i++) if (match(c->arg[i], n)) return 1;
	return from >= c->narg;
}

/* every entry point runs with UTF-8 as the thread's multibyte charset */
static locale_t u8(void)
{
	static locale_t l;
	if (!l) l = newlocale(LC_ALL_MASK, "C.UTF-8", (locale_t)0);
	return uselocale(l);
}

/* ---- listing: OpenArchive reads the whole list, Find* hand it out ---- */
typedef struct { INDIVIDUALINFO *e; int n, i; } List;
static List *H[64];
static pthread_mutex_t hm = PTHREAD_MUTEX_INITIALIZER;

static intptr_t open_list(const char *f)
{
	struct archive *a = rd(f);
	struct archive_entry *e;
	if (!a) return 0;
	List *l = calloc(1, sizeof *l);
	int r;
	while ((r = archive_read_next_header(a, &e)) == ARCHIVE_OK || r == ARCHIVE_WARN) {
		if (archive_entry_filetype(e) == AE_IFDIR) continue;
		l->e = realloc(l->e, (l->n + 1) * sizeof *l->e);
		INDIVIDUALINFO *x = memset(&l->e[l->n++], 0, sizeof *x);
		int64_t sz = archive_entry_size(e);
		if (!archive_entry_size_is_set(e)) {
			char b[65536];
			la_ssize_t k;
			for (sz = 0; (k = archive_read_data(a, b, sizeof b)) > 0;) sz += k;
		}
		x->dwOriginalSize = x->dwCompressedSize = (uint32_t)sz;
		time_t t = archive_entry_mtime(e);
		struct tm tm;
		localtime_r(&t, &tm);
		x->wDate = (tm.tm_year - 80) << 9 | (tm.tm_mon + 1) << 5 | tm.tm_mday;
		x->wTime = tm.tm_hour << 11 | tm.tm_min << 5 | tm.tm_sec / 2;
		snprintf(x->szFileName, sizeof x->szFileName, "%s", nm(e));
	}
	archive_read_free(a);
	intptr_t h = 0;
	pthread_mutex_lock(&hm);
	if (r == ARCHIVE_EOF) /* a damaged archive does not open */
		for (h = 1; h < 64 && H[h]; h++);
	if (h >= 64) h = 0;
	if (h) H[h] = l;
	pthread_mutex_unlock(&hm);
	if (!h) { free(l->e); free(l); }
	return h;
}

static int find(int h, INDIVIDUALINFO *x, int first)
{
	List *l = h > 0 && h < 64 ? H[h] : NULL;
	if (!l) return -1;
	if (first) l->i = 0;
	if (l->i >= l->n) return -1;
	*x = l->e[l->i++];
	return 0;
}

static int close_list(int h)
{
	if (h <= 0 || h >= 64 || !H[h]) return -1;
	pthread_mutex_lock(&hm);
	free(H[h]->e);
	free(H[h]);
	H[h] = NULL;
	pthread_mutex_unlock(&hm);
	return 0;
}

/* ExtractMem: `-n "<arc>" "<path/file>"` (lha), `--i "<arc>" "<path/file>"` (zip) */
static int extract_mem(const char *cmd, unsigned char *buf, uint32_t size, uint32_t *written)
{
	Cmd c;
	int rc = 1;
	parse(cmd, &c);
	struct archive *a = c.narg >= 2 ? rd(c.arg[0]) : NULL;
	struct archive_entry *e;
	if (a) {
		while (next(a, &e))
			if (archive_entry_filetype(e) != AE_IFDIR && wanted(&c, 1, e)) {
				la_ssize_t k = 0;
				uint32_t got = 0;
				while (got < size && (k = archive_read_data(a, buf + got, size - got)) > 0) got += k;
				rc = k < 0;
				if (written) *written = got;
				break;
			}
		archive_read_free(a);
	}
	free(c.buf);
	return rc;
}

/* extract to a folder, keeping paths: arg0 archive, arg1 folder, then names */
static int extract_dir(Cmd *c)
{
	struct archive *a = c->narg >= 2 ? rd(c->arg[0]) : NULL;
	struct archive_entry *e;
	int n = 0, rc = 0;
	if (!a) return 1;
	while (!rc && next(a, &e)) {
		if (!wanted(c, 2, e)) continue;
		char p[4096];
		snprintf(p, sizeof p, "%s/%s", c->arg[1], nm(e));
		archive_entry_set_pathname(e, p);
		rc = archive_read_extract(a, e, ARCHIVE_EXTRACT_TIME | ARCHIVE_EXTRACT_SECURE_NODOTDOT |
		     ARCHIVE_EXTRACT_SECURE_SYMLINKS) < ARCHIVE_WARN;
		n++;
	}
	archive_read_free(a);
	return rc || !n;
}

/* ---- writing zip / 7z ---- */
typedef struct { char *path, *name; int done; } F;
typedef struct { F *f; int n; } Files;

static void add(Files *l, const char *path, const char *name)
{
	l->f = realloc(l->f, (l->n + 1) * sizeof *l->f);
	l->f[l->n++] = (F){strdup(path), strdup(name), 0};
}

static void walk(Files *l, const char *dir, const char *rel, const char *pat, int rec)
{
	DIR *d = opendir(*dir ? dir : ".");
	struct dirent *de;
	if (!d) return;
	while ((de = readdir(d))) {
		char p[4096], r[4096];
		struct stat st;
		if (!strcmp(de->d_name, ".") || !strcmp(de->d_name, "..")) continue;
		snprintf(p, sizeof p, "%s%s", dir, de->d_name);
		snprintf(r, sizeof r, "%s%s", rel, de->d_name);
		if (stat(p, &st)) continue;
		if (S_ISDIR(st.st_mode) && rec) {
			strcat(p, "/");
			strcat(r, "/");
			walk(l, p, r, pat, rec);
		} else if (S_ISREG(st.st_mode) && match(pat, de->d_name)) add(l, p, r);
	}
	closedir(d);
}

static int byname(const void *a, const void *b) /* "mimetype" first (ePub), then by name */
{
	const char *x = ((const F *)a)->name, *y = ((const F *)b)->name;
	int mx = !strcmp(x, "mimetype"), my = !strcmp(y, "mimetype");
	return mx != my ? my - mx : strcmp(x, y);
}

static int addfile(struct archive *w, F *f)
{
	FILE *fp = fopen(f->path, "rb");
	struct stat st;
	if (!fp) return 1;
	fstat(fileno(fp), &st);
	struct archive_entry *e = archive_entry_new();
	archive_entry_set_pathname(e, f->name);
	archive_entry_set_filetype(e, AE_IFREG);
	archive_entry_set_perm(e, 0644);
	archive_entry_set_size(e, st.st_size);
	archive_entry_set_mtime(e, st.st_mtime, 0);
	int rc = archive_write_header(w, e) < ARCHIVE_WARN;
	char b[65536];
	size_t k;
	while (!rc && (k = fread(b, 1, sizeof b, fp)) > 0) rc = archive_write_data(w, b, k) < 0;
	fclose(fp);
	archive_entry_free(e);
	f->done = 1;
	return rc;
}

/* Writes arc anew: its old entries in their order (a new file of the same name takes the old
   one's place), then the new files. */
static int write_arc(const char *arc, int zip, const char *lvl, Files *l)
{
	char tmp[4096];
	snprintf(tmp, sizeof tmp, "%s.XXXXXX", arc);
	int fd = mkstemp(tmp), rc = 0;
	if (fd < 0) return 1;
	fchmod(fd, 0644);
	struct archive *w = archive_write_new(), *r = NULL;
	struct archive_entry *e;
	if (zip) {
		archive_write_set_format_zip(w);
		if (lvl && *lvl == '0') archive_write_set_format_option(w, "zip", "compression", "store");
		else if (lvl) archive_write_set_format_option(w, "zip", "compression-level", lvl);
	} else archive_write_set_format_7zip(w);
	rc = archive_write_open_fd(w, fd) != ARCHIVE_OK;
	if (!rc && access(arc, F_OK) == 0) {
		int x;
		if (!(r = rd(arc))) rc = 1;
		while (!rc && ((x = archive_read_next_header(r, &e)) == ARCHIVE_OK || x == ARCHIVE_WARN)) {
			int j;
			for (j = 0; j < l->n && strcmp(l->f[j].name, nm(e)); j++);
			if (j < l->n) { rc = addfile(w, &l->f[j]); continue; }
			rc = archive_write_header(w, e) < ARCHIVE_WARN;
			char b[65536];
			la_ssize_t k = 0;
			while (!rc && (k = archive_read_data(r, b, sizeof b)) > 0) rc = archive_write_data(w, b, k) < 0;
			if (k < 0) rc = 1;
		}
		if (!rc && x != ARCHIVE_EOF) rc = 1;
	}
	for (int j = 0; !rc && j < l->n; j++)
		if (!l->f[j].done) rc = addfile(w, &l->f[j]);
	if (archive_write_close(w) != ARCHIVE_OK) rc = 1;
	archive_write_free(w);
	if (r) archive_read_free(r);
	close(fd);
	if (rc || rename(tmp, arc)) { unlink(tmp); return 1; }
	return 0;
}

/* arg0 archive; "dir\" sets the folder for what follows; wildcards are expanded in it
   (into subfolders with -r), names relative to it; a plain file keeps its bare name; -j bare names */
static int create(Cmd *c, int zip)
{
	Files l = {0};
	const char *base = "";
	int rc = 1;
	if (c->narg < 2) return 1;
	char *arc = c->arg[0];
	for (int i = 1; i < c->narg; i++) {
		char *s = c->arg[i], full[4096];
		if (*s && s[strlen(s) - 1] == '/') { base = s; continue; }
		snprintf(full, sizeof full, "%s%s", base, s);
		char *b = strrchr(full, '/');
		if (strpbrk(s, "*?")) {
			char pat[4096];
			snprintf(pat, sizeof pat, "%s", b ? b + 1 : full);
			if (b) b[1] = 0; else *full = 0;
			walk(&l, full, "", pat, sw(c, "-r") != NULL);
		} else add(&l, full, b ? b + 1 : full);
	}
	if (sw(c, "-j"))
		for (int i = 0; i < l.n; i++) { char *b = strrchr(l.f[i].name, '/'); if (b) memmove(l.f[i].name, b + 1, strlen(b)); }
	qsort(l.f, l.n, sizeof *l.f, byname);
	const char *lvl = NULL;
	for (int i = 0; zip && i < c->nsw; i++) if (isdigit((unsigned char)c->sw[i][1]) && !c->sw[i][2]) lvl = c->sw[i] + 1;
	if (l.n) rc = write_arc(arc, zip, lvl, &l);
	for (int i = 0; i < l.n; i++) { free(l.f[i].path); free(l.f[i].name); }
	free(l.f);
	return rc;
}

/* UnlhaCompressMem `-n -jm<N> "<arc>" "<name>"`: the buffer is added as <name> by jlha;
   -jm0 stores, other levels compress */
static int lzh_mem(const char *cmd, const unsigned char *buf, uint32_t size)
{
	Cmd c;
	int rc = 1, ran = 0;
	parse(cmd, &c);
	char dir[] = "/tmp/arcXXXXXX", arc[8192], f[4096], cwd[4096];
	if (c.narg < 2 || !mkdtemp(dir)) { free(c.buf); return 1; }
	const char *n = strrchr(c.arg[1], '/') ? strrchr(c.arg[1], '/') + 1 : c.arg[1], *lv = sw(&c, "-jm");
	if (*c.arg[0] == '/') snprintf(arc, sizeof arc, "%s", c.arg[0]);
	else snprintf(arc, sizeof arc, "%s/%s", getcwd(cwd, sizeof cwd) ? cwd : ".", c.arg[0]);
	snprintf(f, sizeof f, "%s/%s", dir, n);
	FILE *fp = fopen(f, "wb");
	if (fp && fwrite(buf, 1, size, fp) == size && !fclose(fp)) {
		/* UTF-8 file names in, Shift_JIS names (as UNLHA32) in the archive */
		char *av[] = {"jlha", lv && *lv == '0' ? "aqz" : "aq", arc, (char *)n, NULL}, *ev[256];
		int k = 0;
		for (char **p = environ; *p && k < 253; p++)
			if (strncmp(*p, "LC_ALL=", 7) && strncmp(*p, "JAVA_TOOL_OPTIONS=", 18)) ev[k++] = *p;
		ev[k++] = "LC_ALL=C.UTF-8";
		ev[k++] = "JAVA_TOOL_OPTIONS=-Duser.language=ja";
		ev[k] = NULL;
		posix_spawn_file_actions_t fa;
		pid_t pid;
		posix_spawn_file_actions_init(&fa);
		posix_spawn_file_actions_addchdir_np(&fa, dir);
		posix_spawn_file_actions_addopen(&fa, 2, "/dev/null", O_WRONLY, 0);
		if (!posix_spawnp(&pid, "jlha", &fa, NULL, av, ev)) { waitpid(pid, NULL, 0); ran = 1; }
		posix_spawn_file_actions_destroy(&fa);
	} else if (fp) fclose(fp);
	unlink(f);
	rmdir(dir);
	/* jlha exits 0 even when it fails: look for the entry */
	struct archive *a = ran ? rd(arc) : NULL;
	struct archive_entry *e;
	if (a) {
		while (rc && next(a, &e))
			rc = strcmp(nm(e), n) || archive_entry_size(e) != size;
		archive_read_free(a);
	}
	free(c.buf);
	return rc;
}

/* command entry points: x / -x extract to a folder; a (7z) and ZIP32J add */
static int command(const char *cmd, int mode) /* 0 extract only, 1 7z, 2 zip */
{
	Cmd c;
	int rc = 1;
	parse(cmd, &c);
	if (mode == 2) rc = create(&c, 1);
	else if ((c.cmd && !strcmp(c.cmd, "x")) || sw(&c, "-x")) rc = extract_dir(&c);
	else if (mode == 1 && c.cmd && !strcmp(c.cmd, "a")) rc = create(&c, 0);
	free(c.buf);
	return rc;
}

#define LOCALE(expr) { locale_t o_ = u8(); int r_ = (expr); uselocale(o_); return r_; }
#define FAMILY(P) \
short P##GetVersion(void) { return ARCHIVE_VERSION_NUMBER / 10000; } \
void *P##OpenArchive(void *w, const char *f, uint32_t m) \
	{ locale_t o_ = u8(); intptr_t h = open_list(f); uselocale(o_); return (void *)h; } \
int P##CloseArchive(int h) { return close_list(h); } \
int P##FindFirst(int h, const char *wild, INDIVIDUALINFO *x) { return find(h, x, 1); } \
int P##FindNext(int h, INDIVIDUALINFO *x) { return find(h, x, 0); } \
int P##ExtractMem(void *w, const char *cmd, unsigned char *b, uint32_t sz, uint32_t *t, uint16_t *at, uint32_t *ws) \
	LOCALE(extract_mem(cmd, b, sz, ws))

FAMILY(Unlha)
FAMILY(UnZip)
FAMILY(SevenZip)
FAMILY(Unrar)

int Unlha(void *w, const char *cmd, char *out, int n) LOCALE(command(cmd, 0))
int UnZip(void *w, const char *cmd, char *out, int n) LOCALE(command(cmd, 0))
int Unrar(void *w, const char *cmd, char *out, int n) LOCALE(command(cmd, 0))
int SevenZip(void *w, const char *cmd, char *out, int n) LOCALE(command(cmd, 1))
int Zip(void *w, const char *cmd, char *out, int n) LOCALE(command(cmd, 2))
int UnlhaCompressMem(void *w, const char *cmd, unsigned char *b, uint32_t sz, uint32_t *t, uint16_t *at, uint32_t *ws)
	LOCALE(lzh_mem(cmd, b, sz))
