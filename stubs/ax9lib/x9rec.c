/* x9rec.c: the record core of the stand-in for the native X9 engine (see x9rec.h). */
#include <stdlib.h>
#include <string.h>
#include <stdarg.h>
#include <ctype.h>
#include "x9rec.h"

char x9_workdir[X9_MAXPATH];
char x9_tracefile[X9_MAXPATH];
int x9_traceon;

/* ---- messages ---- */
static const struct { int code; const char *text; } messages[] = {
    { X9_OK, "Completed successfully" },
    { X9_ERROR, "The operation failed" },
    { X9_BADPARAM, "Invalid parameter" },
    { X9_NOINPUT, "No input file was given" },
    { X9_IOERROR, "I/O error or file format problem: the file can't be read or written, or is not an X9.37 file" },
    { X9_NOTFOUND, "The addressed item, record or field is not in the file" },
    { X9_STOPPED, "The operation was stopped" },
    { X9_IMAGELOAD, "The image could not be loaded" },
    { X9_NOTIMPL, "Not implemented by the stand-in X9 engine" },
    { X9_ITEMFORMAT, "Items do not conform to the X9.37 record format" },
    { X9_ITEMMISMATCH, "Items' image view detail records do not match their image data" },
    { X9_IMAGEMISSING, "Items have missing or unreadable images and may not print" },
    { X9_IMAGEPROFILE, "Images do not conform to Annex F and/or X9.100-181" },
    { X9_NOTBALANCED, "The file does not balance: control records differ from the items" },
    { X9_BADCHARS, "Bad characters were found (replaced by * when a destination is written)" },
    { X9_FILETYPE, "The file's code page or byte order is not the one asked for" },
    { X9_DUPLICATES, "Duplicate items were found" },
};

const char *x9_message(int code)
{
    for (size_t i = 0; i < sizeof messages / sizeof messages[0]; i++)
        if (messages[i].code == code) return messages[i].text;
    return NULL;
}

/* ---- code page: CP037 for the printable ASCII characters, the other byte values paired in
 * order so that translation is lossless both ways ---- */
static const char printable[] = " !\"#$%&'()*+,-./0123456789:;<=>?@ABCDEFGHIJKLMNOPQRSTUVWXYZ[\\]^_`abcdefghijklmnopqrstuvwxyz{|}~";
static const unsigned char ebc[] = {
    0x40, 0x5A, 0x7F, 0x7B, 0x5B, 0x6C, 0x50, 0x7D, 0x4D, 0x5D, 0x5C, 0x4E, 0x6B, 0x60, 0x4B, 0x61,
    0xF0, 0xF1, 0xF2, 0xF3, 0xF4, 0xF5, 0xF6, 0xF7, 0xF8, 0xF9, 0x7A, 0x5E, 0x4C, 0x7E, 0x6E, 0x6F, 0x7C,
    0xC1, 0xC2, 0xC3, 0xC4, 0xC5, 0xC6, 0xC7, 0xC8, 0xC9, 0xD1, 0xD2, 0xD3, 0xD4, 0xD5, 0xD6, 0xD7, 0xD8, 0xD9,
    0xE2, 0xE3, 0xE4, 0xE5, 0xE6, 0xE7, 0xE8, 0xE9, 0xBA, 0xE0, 0xBB, 0xB0, 0x6D, 0x79,
    0x81, 0x82, 0x83, 0x84, 0x85, 0x86, 0x87, 0x88, 0x89, 0x91, 0x92, 0x93, 0x94, 0x95, 0x96, 0x97, 0x98, 0x99,
    0xA2, 0xA3, 0xA4, 0xA5, 0xA6, 0xA7, 0xA8, 0xA9, 0xC0, 0x4F, 0xD0, 0xA1 };
static unsigned char e2a[256], a2e[256];
static int cp_ready;

static void cp_init(void)
{
    unsigned char usedA[256] = {0}, usedE[256] = {0};
    for (int i = 0; printable[i]; i++) {
        unsigned char a = (unsigned char)printable[i], e = ebc[i];
        a2e[a] = e; e2a[e] = a; usedA[a] = usedE[e] = 1;
    }
    for (int a = 0, e = 0; a < 256; a++) {
        if (usedA[a]) continue;
        while (usedE[e]) e++;
        a2e[a] = (unsigned char)e; e2a[e] = (unsigned char)a; usedE[e] = 1;
    }
    cp_ready = 1;
}
unsigned char x9_e2a(unsigned char c) { if (!cp_ready) cp_init(); return e2a[c]; }
unsigned char x9_a2e(unsigned char c) { if (!cp_ready) cp_init(); return a2e[c]; }

/* Character ranges of a record: all of it, except in a 52 record its digital signature and
 * image data. lenAt reads a length field given in either code page. */
static long lenAt(const unsigned char *d, long len, long off, int n, int ebcdic)
{
    long v = 0;
    if (off + n > len) return -1;
    for (int i = 0; i < n; i++) {
        unsigned char c = ebcdic ? x9_e2a(d[off + i]) : d[off + i];
        if (c == ' ' && v == 0) continue;
        if (!isdigit(c)) return -1;
        v = v * 10 + (c - '0');
    }
    return v;
}

static int spans(const unsigned char *d, long len, int type, int ebcdic, long span[3][2])
{
    if (type != 52) { span[0][0] = 0; span[0][1] = len; return 1; }
    long k = lenAt(d, len, 101, 4, ebcdic);
    if (k < 0 || 110 + k > len) { span[0][0] = 0; span[0][1] = len < 105 ? len : 105; return 1; }
    long s = lenAt(d, len, 105 + k, 5, ebcdic);
    span[0][0] = 0; span[0][1] = 110 + k;
    if (s < 0 || 117 + k + s > len) return 1;
    span[1][0] = 110 + k + s; span[1][1] = 117 + k + s;
    return 2;
}

int x9_char_spans(const X9Rec *r, long span[3][2]) { return spans(r->d, r->len, r->type, 0, span); }

int x9_image(const X9Rec *r, unsigned char **img, long *len)
{
    long sp[3][2];
    if (r->type != 52 || spans(r->d, r->len, 52, 0, sp) < 2) return -1;
    long n = lenAt(r->d, r->len, sp[1][0], 7, 0);
    if (n < 0 || sp[1][1] + n > r->len) return -1;
    *img = r->d + sp[1][1]; *len = n;
    return 0;
}

static void translate(unsigned char *d, long len, int type, int toAscii)
{
    long sp[3][2];
    int n = spans(d, len, type, toAscii, sp);
    for (int i = 0; i < n; i++)
        for (long j = sp[i][0]; j < sp[i][1]; j++) d[j] = toAscii ? x9_e2a(d[j]) : x9_a2e(d[j]);
}

/* ---- paths, trace, data ---- */
void x9_path(char *out, int size, const char *path)
{
    snprintf(out, size, "%s", path ? path : "");
    for (char *c = out; *c; c++) if (*c == '\\') *c = '/';
}

FILE *x9_fopen(const char *path, const char *mode)
{
    char p[1024];
    if (!path || !*path) return NULL;
    x9_path(p, sizeof p, path);
    return fopen(p, mode);
}

const char *x9_basename(const char *path)
{
    const char *b = path;
    for (const char *c = path; *c; c++) if (*c == '/' || *c == '\\') b = c + 1;
    return b;
}

void x9_outname(const X9Parameters *p, const char *src, const char *suffix, char *out, int size)
{
    char dir[X9_MAXPATH * 2];
    if (p && p->szDestFileName[0]) { x9_path(out, size, p->szDestFileName); return; }
    if (p && p->szWorkingDir[0]) x9_path(dir, sizeof dir, p->szWorkingDir);
    else if (x9_workdir[0]) x9_path(dir, sizeof dir, x9_workdir);
    else {
        x9_path(dir, sizeof dir, src);
        char *s = strrchr(dir, '/');
        if (s) *s = 0; else strcpy(dir, ".");
    }
    size_t l = strlen(dir);
    if (l && dir[l - 1] == '/') dir[l - 1] = 0;
    snprintf(out, size, "%s/%s%s", dir, x9_basename(src), suffix ? suffix : "");
}

void x9_trace(int error, const char *fmt, ...)
{
    if ((!x9_traceon && !error) || !x9_tracefile[0]) return;
    FILE *fp = x9_fopen(x9_tracefile, "a");
    if (!fp) return;
    va_list ap;
    va_start(ap, fmt);
    fputs(error ? "ax9lib error: " : "ax9lib: ", fp);
    vfprintf(fp, fmt, ap);
    fputc('\n', fp);
    va_end(ap);
    fclose(fp);
}

void x9_data_clear(X9Parameters *p) { p->szData[0] = 0; p->nDataLength = 0; }

void x9_data(X9Parameters *p, const char *fmt, ...)
{
    size_t l = strnlen(p->szData, X9_MAXDATA - 1);
    va_list ap;
    va_start(ap, fmt);
    vsnprintf(p->szData + l, X9_MAXDATA - l, fmt, ap);
    va_end(ap);
    p->nDataLength = (int)strlen(p->szData);
}

int x9_progress(X9Parameters *p, int total, int cur, const char *desc)
{
    if (!p || !p->callback) return 0;
    return p->callback(total, cur, 1, 1, desc ? desc : "") != 0;
}

/* ---- reading and building ---- */
X9File *x9_new(void)
{
    X9File *f = calloc(1, sizeof *f);
    f->hdr = f->ctl = -1;
    return f;
}

X9Rec *x9_add(X9File *f, const unsigned char *d, long len)
{
    if (f->nrec == f->caprec) {
        f->caprec = f->caprec ? f->caprec * 2 : 64;
        f->rec = realloc(f->rec, f->caprec * sizeof *f->rec);
    }
    X9Rec *r = &f->rec[f->nrec++];
    r->d = malloc(len > 0 ? len : 1);
    memcpy(r->d, d, len);
    r->len = len;
    r->type = (len >= 2 && isdigit(d[0]) && isdigit(d[1])) ? (d[0] - '0') * 10 + d[1] - '0' : -1;
    r->item = r->bundle = r->cl = -1;
    return r;
}

X9Rec *x9_add_blank(X9File *f, int type)
{
    unsigned char b[80];
    memset(b, ' ', 80);
    b[0] = (unsigned char)('0' + type / 10); b[1] = (unsigned char)('0' + type % 10);
    return x9_add(f, b, 80);
}

void x9_free(X9File *f)
{
    if (!f) return;
    for (int i = 0; i < f->nrec; i++) free(f->rec[i].d);
    free(f->rec); free(f->item); free(f->bundle); free(f->cl); free(f);
}

static int isdig2(unsigned char a, unsigned char b, int ebcdic)
{
    if (ebcdic) { a = x9_e2a(a); b = x9_e2a(b); }
    return isdigit(a) && isdigit(b);
}

static unsigned long rdlen(const unsigned char *p, int motorola)
{
    return motorola ? ((unsigned long)p[0] << 24 | p[1] << 16 | p[2] << 8 | p[3])
                    : ((unsigned long)p[3] << 24 | p[2] << 16 | p[1] << 8 | p[0]);
}

X9File *x9_read(const char *path, int *rc)
{
    if (!path || !*path) { *rc = X9_NOINPUT; return NULL; }
    *rc = X9_IOERROR;
    FILE *fp = x9_fopen(path, "rb");
    if (!fp) { x9_trace(1, "cannot open %s", path); return NULL; }
    fseek(fp, 0, SEEK_END);
    long n = ftell(fp);
    fseek(fp, 0, SEEK_SET);
    unsigned char *buf = malloc(n > 0 ? n : 1);
    if (n < 6 || fread(buf, 1, n, fp) != (size_t)n) { fclose(fp); free(buf); x9_trace(1, "cannot read %s", path); return NULL; }
    fclose(fp);
    int motorola = -1, ebcdic = -1;
    for (int m = 1; m >= 0 && motorola < 0; m--) {
        unsigned long l = rdlen(buf, m);
        if (l < 2 || l > (unsigned long)(n - 4)) continue;
        if (isdig2(buf[4], buf[5], 0)) { motorola = m; ebcdic = 0; }
        else if (isdig2(buf[4], buf[5], 1)) { motorola = m; ebcdic = 1; }
    }
    if (motorola < 0) { free(buf); x9_trace(1, "%s is not an X9.37 file", path); return NULL; }
    X9File *f = x9_new();
    f->motorola = motorola; f->ebcdic = ebcdic;
    for (long off = 0; off < n; ) {
        unsigned long l = off + 4 <= n ? rdlen(buf + off, motorola) : 0;
        if (l < 2 || l > (unsigned long)(n - off - 4) || !isdig2(buf[off + 4], buf[off + 5], ebcdic)) {
            x9_trace(1, "%s: bad record at byte %ld", path, off);
            x9_free(f); free(buf); return NULL;
        }
        if (ebcdic) translate(buf + off + 4, l, x9_e2a(buf[off + 4]) * 10 + x9_e2a(buf[off + 5]) - 11 * '0', 1);
        x9_add(f, buf + off + 4, l);
        off += 4 + l;
    }
    free(buf);
    x9_index(f);
    *rc = X9_OK;
    return f;
}

void x9_index(X9File *f)
{
    int curcl = -1, curbu = -1, curit = -1;
    free(f->item); free(f->bundle); free(f->cl);
    f->item = calloc(f->nrec + 1, sizeof *f->item);
    f->bundle = calloc(f->nrec + 1, sizeof *f->bundle);
    f->cl = calloc(f->nrec + 1, sizeof *f->cl);
    f->nitem = f->nbundle = f->ncl = 0;
    f->hdr = f->ctl = -1;
    for (int i = 0; i < f->nrec; i++) {
        X9Rec *r = &f->rec[i];
        int t = r->type;
        if (t == 1) { f->hdr = i; curcl = curbu = curit = -1; }
        else if (t == 99) { f->ctl = i; curcl = curbu = curit = -1; }
        else if (t == 10) {
            curcl = f->ncl++;
            f->cl[curcl] = (X9CashLetter){ i, -1, f->nbundle, 0 };
            curbu = curit = -1;
        } else if (t == 20 || ((t == 25 || t == 31) && curbu < 0)) {
            if (curcl < 0) { curcl = f->ncl++; f->cl[curcl] = (X9CashLetter){ -1, -1, f->nbundle, 0 }; }
            curbu = f->nbundle++;
            f->bundle[curbu] = (X9Bundle){ t == 20 ? i : -1, -1, f->nitem, 0, curcl };
            f->cl[curcl].nbundles++;
            curit = -1;
        }
        if (t == 25 || t == 31) {
            curit = f->nitem++;
            f->item[curit] = (X9Item){ i, 0, curcl + 1, curbu - f->cl[curcl].bundle0 + 1, f->bundle[curbu].nitems + 1 };
            f->bundle[curbu].nitems++;
        } else if (t == 70) {
            if (curbu >= 0) f->bundle[curbu].ctl = i;
            r->bundle = curbu; r->cl = curcl;
            curbu = curit = -1;
            continue;
        } else if (t == 90) {
            if (curcl >= 0) f->cl[curcl].ctl = i;
            r->cl = curcl;
            curcl = curbu = curit = -1;
            continue;
        }
        if (curit >= 0) f->item[curit].nrec++;
        r->item = curit; r->bundle = curbu; r->cl = curcl;
    }
}

static void wr4(unsigned char *p, unsigned long v, int motorola)
{
    for (int i = 0; i < 4; i++) p[motorola ? 3 - i : i] = (unsigned char)(v >> (8 * i));
}

int x9_write(const X9File *f, const char *path, int ebcdic, int motorola)
{
    FILE *fp = x9_fopen(path, "wb");
    if (!fp) { x9_trace(1, "cannot write %s", path); return X9_IOERROR; }
    int ok = 1;
    for (int i = 0; i < f->nrec && ok; i++) {
        const X9Rec *r = &f->rec[i];
        unsigned char l[4], *d = malloc(r->len > 0 ? r->len : 1);
        memcpy(d, r->d, r->len);
        if (ebcdic) translate(d, r->len, r->type, 0);
        wr4(l, (unsigned long)r->len, motorola);
        ok = fwrite(l, 1, 4, fp) == 4 && fwrite(d, 1, r->len, fp) == (size_t)r->len;
        free(d);
    }
    if (fclose(fp) != 0) ok = 0;
    return ok ? X9_OK : X9_IOERROR;
}

X9File *x9_subset(const X9File *f, const char *keepItem)
{
    char *bk = calloc(f->nbundle + 1, 1), *ck = calloc(f->ncl + 1, 1);
    for (int b = 0; b < f->nbundle; b++) {
        bk[b] = f->bundle[b].nitems == 0;
        for (int k = 0; k < f->bundle[b].nitems; k++) if (keepItem[f->bundle[b].item0 + k]) bk[b] = 1;
    }
    for (int c = 0; c < f->ncl; c++) {
        ck[c] = f->cl[c].nbundles == 0;
        for (int k = 0; k < f->cl[c].nbundles; k++) if (bk[f->cl[c].bundle0 + k]) ck[c] = 1;
    }
    X9File *o = x9_new();
    o->ebcdic = f->ebcdic; o->motorola = f->motorola;
    for (int i = 0; i < f->nrec; i++) {
        const X9Rec *r = &f->rec[i];
        if ((r->item >= 0 && !keepItem[r->item]) || (r->bundle >= 0 && !bk[r->bundle]) || (r->cl >= 0 && !ck[r->cl])) continue;
        x9_add(o, r->d, r->len);
    }
    free(bk); free(ck);
    x9_index(o);
    x9_balance(o);
    return o;
}

/* ---- control records ---- */
int x9_item_index(const X9File *f, int cl, int bu, int it)
{
    for (int i = 0; i < f->nitem; i++)
        if (f->item[i].cl == cl && f->item[i].bu == bu && f->item[i].it == it) return i;
    return -1;
}

long long x9_item_amount(const X9File *f, int item)
{
    const X9Rec *r = &f->rec[f->item[item].rec0];
    long long v = r->type == 25 ? x9_num(r, 48, 10) : x9_num(r, 32, 10);
    return v < 0 ? 0 : v;
}

int x9_item_images(const X9File *f, int item)
{
    int n = 0;
    for (int k = 0; k < f->item[item].nrec; k++) if (f->rec[f->item[item].rec0 + k].type == 50) n++;
    return n;
}

/* Totals of bundle b (items, amount, MICR valid amount, images); b < 0 sums cash letter c, and
 * c < 0 too the whole file. */
typedef struct { long long items, amount, micr, images, bundles, cls; } Totals;
static Totals totals(const X9File *f, int b, int c)
{
    Totals t = {0};
    for (int i = 0; i < f->nitem; i++) {
        const X9Rec *r = &f->rec[f->item[i].rec0];
        if (b >= 0 ? r->bundle != b : (c >= 0 && r->cl != c)) continue;
        t.items++;
        t.amount += x9_item_amount(f, i);
        if (r->type == 25 && r->len >= 75 && r->d[74] == '1') t.micr += x9_item_amount(f, i);
        t.images += x9_item_images(f, i);
    }
    t.bundles = c >= 0 ? f->cl[c].nbundles : f->nbundle;
    t.cls = f->ncl;
    return t;
}

/* The control fields: record type, position, length, and which total goes there. */
enum { T_ITEMS, T_AMOUNT, T_MICR, T_IMAGES, T_BUNDLES, T_CLS, T_RECORDS };
static const struct { int type, pos, len, what; const char *name; } controls[] = {
    { 70, 3, 4, T_ITEMS, "bundle item count" }, { 70, 7, 12, T_AMOUNT, "bundle total amount" },
    { 70, 19, 12, T_MICR, "bundle MICR valid total amount" }, { 70, 31, 5, T_IMAGES, "bundle image count" },
    { 90, 3, 6, T_BUNDLES, "cash letter bundle count" }, { 90, 9, 8, T_ITEMS, "cash letter item count" },
    { 90, 17, 14, T_AMOUNT, "cash letter total amount" }, { 90, 31, 9, T_IMAGES, "cash letter image count" },
    { 99, 3, 6, T_CLS, "file cash letter count" }, { 99, 9, 8, T_RECORDS, "file record count" },
    { 99, 17, 8, T_ITEMS, "file item count" }, { 99, 25, 16, T_AMOUNT, "file total amount" },
};

static long long pick(const Totals *t, int what, const X9File *f)
{
    switch (what) {
    case T_ITEMS: return t->items; case T_AMOUNT: return t->amount; case T_MICR: return t->micr;
    case T_IMAGES: return t->images; case T_BUNDLES: return t->bundles; case T_CLS: return t->cls;
    default: return f->nrec;
    }
}

/* Walks every control record; with fix set writes the totals, else counts and tells differences.
 * The MICR valid total is left alone where the record leaves it blank (a conditional field). */
static int controls_walk(X9File *f, int fix, char *msg, int size)
{
    int diffs = 0;
    if (msg && size) msg[0] = 0;
    for (int i = 0; i < f->nrec; i++) {
        X9Rec *r = &f->rec[i];
        if (r->type != 70 && r->type != 90 && r->type != 99) continue;
        if (r->type == 70 && r->bundle < 0) continue;
        if (r->type == 90 && r->cl < 0) continue;
        Totals t = totals(f, r->type == 70 ? r->bundle : -1, r->type == 90 ? r->cl : -1);
        for (size_t k = 0; k < sizeof controls / sizeof controls[0]; k++) {
            if (controls[k].type != r->type) continue;
            char blank[20];
            x9_get(r, controls[k].pos, controls[k].len, blank);
            if (controls[k].what == T_MICR && strspn(blank, " ") == strlen(blank)) continue;
            long long want = pick(&t, controls[k].what, f), have = x9_num(r, controls[k].pos, controls[k].len);
            if (want == have) continue;
            if (fix) { x9_putnum(r, controls[k].pos, controls[k].len, want); continue; }
            diffs++;
            if (msg && strlen(msg) + 120 < (size_t)size)
                sprintf(msg + strlen(msg), "Record %d (type %02d): %s is %lld, items give %lld\n",
                        i + 1, r->type, controls[k].name, have, want);
        }
    }
    return diffs;
}

void x9_balance(X9File *f) { controls_walk(f, 1, NULL, 0); }
int x9_check_balance(const X9File *f, char *msg, int size) { return controls_walk((X9File *)f, 0, msg, size); }

/* ---- fields ---- */
void x9_get(const X9Rec *r, int pos, int len, char *out)
{
    for (int i = 0; i < len; i++) {
        long o = pos - 1 + i;
        out[i] = o < r->len ? (char)r->d[o] : ' ';
    }
    out[len] = 0;
}

long long x9_num(const X9Rec *r, int pos, int len)
{
    long long v = 0;
    if (pos - 1 + len > r->len || len > 18) return -1;
    for (int i = 0; i < len; i++) {
        unsigned char c = r->d[pos - 1 + i];
        if (!isdigit(c)) return -1;
        v = v * 10 + (c - '0');
    }
    return v;
}

void x9_put(X9Rec *r, int pos, int len, const char *s)
{
    size_t l = strlen(s);
    for (int i = 0; i < len && pos - 1 + i < r->len; i++) r->d[pos - 1 + i] = (size_t)i < l ? (unsigned char)s[i] : ' ';
}

void x9_putnum(X9Rec *r, int pos, int len, long long v)
{
    char b[32];
    snprintf(b, sizeof b, "%0*lld", len, v < 0 ? 0 : v);
    x9_put(r, pos, len, b + strlen(b) - len);
}

static const X9FieldDef fields[] = {
    {1,1,1,2,'N',"Record Type"}, {1,2,3,2,'N',"Standard Level"}, {1,3,5,1,'A',"Test File Indicator"},
    {1,4,6,9,'N',"Immediate Destination Routing Number"}, {1,5,15,9,'N',"Immediate Origin Routing Number"},
    {1,6,24,8,'N',"File Creation Date"}, {1,7,32,4,'N',"File Creation Time"}, {1,8,36,1,'A',"Resend Indicator"},
    {1,9,37,18,'A',"Immediate Destination Name"}, {1,10,55,18,'A',"Immediate Origin Name"}, {1,11,73,1,'A',"File ID Modifier"},
    {1,12,74,2,'A',"Country Code"}, {1,13,76,4,'A',"User Field"}, {1,14,80,1,'A',"Reserved"},
    {10,1,1,2,'N',"Record Type"}, {10,2,3,2,'N',"Collection Type Indicator"}, {10,3,5,9,'N',"Destination Routing Number"},
    {10,4,14,9,'N',"ECE Institution Routing Number"}, {10,5,23,8,'N',"Cash Letter Business Date"},
    {10,6,31,8,'N',"Cash Letter Creation Date"}, {10,7,39,4,'N',"Cash Letter Creation Time"},
    {10,8,43,1,'A',"Cash Letter Record Type Indicator"}, {10,9,44,1,'A',"Cash Letter Documentation Type Indicator"},
    {10,10,45,8,'A',"Cash Letter ID"}, {10,11,53,14,'A',"Originator Contact Name"}, {10,12,67,10,'A',"Originator Contact Phone Number"},
    {10,13,77,1,'A',"Fed Work Type"}, {10,14,78,2,'A',"User Field"}, {10,15,80,1,'A',"Reserved"},
    {20,1,1,2,'N',"Record Type"}, {20,2,3,2,'N',"Collection Type Indicator"}, {20,3,5,9,'N',"Destination Routing Number"},
    {20,4,14,9,'N',"ECE Institution Routing Number"}, {20,5,23,8,'N',"Bundle Business Date"}, {20,6,31,8,'N',"Bundle Creation Date"},
    {20,7,39,10,'A',"Bundle ID"}, {20,8,49,4,'n',"Bundle Sequence Number"}, {20,9,53,2,'A',"Cycle Number"},
    {20,10,55,9,'n',"Return Location Routing Number"}, {20,11,64,5,'A',"User Field"}, {20,12,69,12,'A',"Reserved"},
    {25,1,1,2,'N',"Record Type"}, {25,2,3,15,'A',"Auxiliary On-Us"}, {25,3,18,1,'A',"External Processing Code"},
    {25,4,19,8,'N',"Payor Bank Routing Number"}, {25,5,27,1,'A',"Payor Bank Routing Number Check Digit"}, {25,6,28,20,'A',"On-Us"},
    {25,7,48,10,'N',"Item Amount"}, {25,8,58,15,'A',"ECE Institution Item Sequence Number"}, {25,9,73,1,'A',"Documentation Type Indicator"},
    {25,10,74,1,'A',"Return Acceptance Indicator"}, {25,11,75,1,'A',"MICR Valid Indicator"}, {25,12,76,1,'A',"BOFD Indicator"},
    {25,13,77,2,'N',"Check Detail Record Addendum Count"}, {25,14,79,1,'A',"Correction Indicator"}, {25,15,80,1,'A',"Archive Type Indicator"},
    {26,1,1,2,'N',"Record Type"}, {26,2,3,1,'N',"Record Number"}, {26,3,4,9,'n',"BOFD Routing Number"}, {26,4,13,8,'n',"BOFD Business Date"},
    {26,5,21,15,'A',"BOFD Item Sequence Number"}, {26,6,36,18,'A',"Deposit Account Number at BOFD"}, {26,7,54,5,'A',"BOFD Deposit Branch"},
    {26,8,59,15,'A',"Payee Name"}, {26,9,74,1,'A',"Truncation Indicator"}, {26,10,75,1,'A',"BOFD Conversion Indicator"},
    {26,11,76,1,'A',"BOFD Correction Indicator"}, {26,12,77,1,'A',"User Field"}, {26,13,78,3,'A',"Reserved"},
    {28,1,1,2,'N',"Record Type"}, {28,2,3,2,'N',"Record Number"}, {28,3,5,9,'n',"Endorsing Bank Routing Number"},
    {28,4,14,8,'n',"Endorsement Date"}, {28,5,22,15,'A',"Endorsing Bank Item Sequence Number"}, {28,6,37,1,'A',"Truncation Indicator"},
    {28,7,38,1,'A',"Conversion Indicator"}, {28,8,39,1,'A',"Correction Indicator"}, {28,9,40,1,'A',"Return Reason"},
    {28,10,41,19,'A',"User Field"}, {28,11,60,1,'A',"Endorsing Bank Identifier"}, {28,12,61,20,'A',"Reserved"},
    {31,1,1,2,'N',"Record Type"}, {31,2,3,8,'N',"Payor Bank Routing Number"}, {31,3,11,1,'A',"Check Digit"},
    {31,4,12,20,'A',"On-Us Return Record"}, {31,5,32,10,'N',"Item Amount"}, {31,6,42,1,'A',"Return Reason"},
    {31,7,43,2,'N',"Return Record Addendum Count"}, {31,8,45,1,'A',"Return Documentation Type Indicator"},
    {31,9,46,8,'n',"Forward Bundle Date"}, {31,10,54,15,'A',"ECE Institution Item Sequence Number"},
    {31,11,69,1,'A',"External Processing Code"}, {31,12,70,1,'A',"Return Notification Indicator"},
    {31,13,71,1,'A',"Return Archive Type Indicator"}, {31,14,72,9,'A',"Reserved"},
    {50,1,1,2,'N',"Record Type"}, {50,2,3,1,'N',"Image Indicator"}, {50,3,4,9,'N',"Image Creator Routing Number"},
    {50,4,13,8,'N',"Image Creator Date"}, {50,5,21,2,'n',"Image View Format Indicator"},
    {50,6,23,2,'n',"Image View Compression Algorithm Identifier"}, {50,7,25,7,'n',"Image View Data Size"},
    {50,8,32,1,'N',"View Side Indicator"}, {50,9,33,2,'N',"View Descriptor"}, {50,10,35,1,'n',"Digital Signature Indicator"},
    {50,11,36,2,'n',"Digital Signature Method"}, {50,12,38,5,'n',"Security Key Size"}, {50,13,43,7,'n',"Start of Protected Data"},
    {50,14,50,7,'n',"Length of Protected Data"}, {50,15,57,1,'A',"Image Recreate Indicator"}, {50,16,58,8,'A',"User Field"},
    {50,17,66,15,'A',"Reserved"},
    {52,1,1,2,'N',"Record Type"}, {52,2,3,9,'N',"ECE Institution Routing Number"}, {52,3,12,8,'N',"Bundle Business Date"},
    {52,4,20,2,'A',"Cycle Number"}, {52,5,22,15,'A',"ECE Institution Item Sequence Number"}, {52,6,37,16,'A',"Security Originator Name"},
    {52,7,53,16,'A',"Security Authenticator Name"}, {52,8,69,16,'A',"Security Key Name"}, {52,9,85,1,'n',"Clipping Origin"},
    {52,10,86,4,'n',"Clipping Coordinate h1"}, {52,11,90,4,'n',"Clipping Coordinate h2"}, {52,12,94,4,'n',"Clipping Coordinate v1"},
    {52,13,98,4,'n',"Clipping Coordinate v2"}, {52,14,102,4,'N',"Length of Image Reference Key"},
    {70,1,1,2,'N',"Record Type"}, {70,2,3,4,'N',"Items Within Bundle Count"}, {70,3,7,12,'N',"Bundle Total Amount"},
    {70,4,19,12,'n',"MICR Valid Total Amount"}, {70,5,31,5,'N',"Images within Bundle Count"}, {70,6,36,20,'A',"User Field"},
    {70,7,56,25,'A',"Reserved"},
    {90,1,1,2,'N',"Record Type"}, {90,2,3,6,'N',"Bundle Count"}, {90,3,9,8,'N',"Items Within Cash Letter Count"},
    {90,4,17,14,'N',"Cash Letter Total Amount"}, {90,5,31,9,'N',"Images within Cash Letter Count"},
    {90,6,40,18,'A',"ECE Institution Name"}, {90,7,58,8,'n',"Settlement Date"}, {90,8,66,15,'A',"Reserved"},
    {99,1,1,2,'N',"Record Type"}, {99,2,3,6,'N',"Cash Letter Count"}, {99,3,9,8,'N',"Total Record Count"},
    {99,4,17,8,'N',"Total Item Count"}, {99,5,25,16,'N',"File Total Amount"}, {99,6,41,14,'A',"Immediate Origin Contact Name"},
    {99,7,55,10,'A',"Immediate Origin Contact Phone Number"}, {99,8,65,16,'A',"Reserved"},
};

const X9FieldDef *x9_fielddefs(int *n) { *n = (int)(sizeof fields / sizeof fields[0]); return fields; }

const X9FieldDef *x9_fielddef(int type, int field)
{
    for (size_t i = 0; i < sizeof fields / sizeof fields[0]; i++)
        if (fields[i].type == type && fields[i].field == field) return &fields[i];
    return NULL;
}

/* ---- TIFF ---- */
const int x9_tifftags[15] = { 254, 256, 257, 258, 259, 262, 266, 273, 274, 278, 279, 282, 283, 293, 296 };

static unsigned rd16(const unsigned char *p, int mm) { return mm ? (unsigned)(p[0] << 8 | p[1]) : (unsigned)(p[1] << 8 | p[0]); }
static unsigned long rd32(const unsigned char *p, int mm) { return rdlen(p, mm); }
static int typesize(int type)
{
    static const int s[] = { 0, 1, 1, 2, 4, 8, 1, 1, 2, 4, 8, 4, 8 };
    return type > 0 && type < 13 ? s[type] : 0;
}

int x9_tiff_read(const unsigned char *d, long n, X9Tiff *t)
{
    memset(t, 0, sizeof *t);
    if (n < 8) return -1;
    if (d[0] == 'I' && d[1] == 'I') t->motorola = 0;
    else if (d[0] == 'M' && d[1] == 'M') t->motorola = 1;
    else return -1;
    int mm = t->motorola;
    if (rd16(d + 2, mm) != 42) return -1;
    unsigned long ifd = rd32(d + 4, mm);
    if (ifd + 2 > (unsigned long)n) return -1;
    for (unsigned long next = ifd; next && next + 2 <= (unsigned long)n && t->pages < 16; t->pages++)
        next = next + 2 + 12 * rd16(d + next, mm) + 4 <= (unsigned long)n ? rd32(d + next + 2 + 12 * rd16(d + next, mm), mm) : 0;
    t->fill = 1; t->orientation = 1;
    int cnt = rd16(d + ifd, mm);
    for (int i = 0; i < cnt && ifd + 2 + 12 * (i + 1) <= (unsigned long)n; i++) {
        const unsigned char *e = d + ifd + 2 + 12 * i;
        int tag = rd16(e, mm), type = rd16(e + 2, mm);
        unsigned long count = rd32(e + 4, mm), size = count * typesize(type);
        const unsigned char *v = size <= 4 ? e + 8 : (rd32(e + 8, mm) + size <= (unsigned long)n ? d + rd32(e + 8, mm) : NULL);
        unsigned long val = 0;
        double rat = 0;
        if (v && type == 3) val = rd16(v, mm);
        else if (v && type == 4) val = rd32(v, mm);
        else if (v && type == 5 && rd32(v + 4, mm)) rat = (double)rd32(v, mm) / rd32(v + 4, mm);
        if (tag >= 32768) t->privatetags++;
        int k;
        for (k = 0; k < 15 && x9_tifftags[k] != tag; k++) ;
        if (k == 15) continue;
        t->tags |= 1u << k;
        int shortOrLong = type == 3 || type == 4;
        int okType = (tag == 254 || tag == 293) ? type == 4 : (tag == 282 || tag == 283) ? type == 5
                   : (tag == 256 || tag == 257 || tag == 273 || tag == 278 || tag == 279) ? shortOrLong : type == 3;
        if (!okType) t->badtypes++;
        switch (tag) {
        case 254: t->subfile = (int)val; break;
        case 256: t->width = (long)val; break;
        case 257: t->height = (long)val; break;
        case 258: t->bps = (int)val; break;
        case 259: t->compression = (int)val; break;
        case 262: t->photometric = (int)val; break;
        case 266: t->fill = (int)val; break;
        case 273: t->nstrips = (int)count; t->stripoff = (long)val; break;
        case 274: t->orientation = (int)val; break;
        case 278: t->rowsperstrip = (long)val; break;
        case 279: t->stripbytes = (long)val; break;
        case 282: t->xres = rat; break;
        case 283: t->yres = rat; break;
        case 293: t->t6 = (int)val; break;
        case 296: t->resunit = (int)val; break;
        }
    }
    return 0;
}

static void swapbytes(unsigned char *p, long count, int unit)
{
    for (long i = 0; i < count; i++, p += unit)
        for (int a = 0, b = unit - 1; a < b; a++, b--) { unsigned char c = p[a]; p[a] = p[b]; p[b] = c; }
}

int x9_tiff_swap(unsigned char *d, long n)
{
    X9Tiff t;
    if (x9_tiff_read(d, n, &t) != 0) return -1;
    int mm = t.motorola;
    unsigned long ifd = rd32(d + 4, mm);
    d[0] = d[1] = mm ? 'I' : 'M';
    swapbytes(d + 2, 1, 2); swapbytes(d + 4, 1, 4);
    for (int pages = 0; ifd && ifd + 2 <= (unsigned long)n && pages < 16; pages++) {
        int cnt = rd16(d + ifd, mm);
        if (ifd + 2 + 12 * cnt + 4 > (unsigned long)n) return -1;
        swapbytes(d + ifd, 1, 2);
        for (int i = 0; i < cnt; i++) {
            unsigned char *e = d + ifd + 2 + 12 * i;
            int type = rd16(e + 2, mm), unit = typesize(type);
            unsigned long count = rd32(e + 4, mm), size = count * unit;
            if (type == 5 || type == 10) { unit = 4; count *= 2; }
            unsigned char *v = e + 8;
            if (size > 4) {
                unsigned long off = rd32(e + 8, mm);
                swapbytes(e + 8, 1, 4);
                v = off + size <= (unsigned long)n ? d + off : NULL;
            }
            swapbytes(e, 1, 2); swapbytes(e + 2, 1, 2); swapbytes(e + 4, 1, 4);
            if (v && unit > 1) swapbytes(v, size > 4 ? (long)count : 4 / unit, unit);
        }
        unsigned char *nx = d + ifd + 2 + 12 * cnt;
        ifd = rd32(nx, mm);
        swapbytes(nx, 1, 4);
    }
    return 0;
}

int x9_tiff_eofb(const unsigned char *d, long n, const X9Tiff *t)
{
    if (t->nstrips != 1 || t->stripoff <= 0 || t->stripbytes < 3 || t->stripoff + t->stripbytes > n) return 0;
    const unsigned char *s = d + t->stripoff;
    long end = t->stripbytes;
    while (end > 0 && s[end - 1] == 0) end--;
    if (end < 3) return 0;
    unsigned long bits = 0;
    for (long i = end - 4 < 0 ? 0 : end - 4; i < end; i++) {
        unsigned char c = s[i];
        if (t->fill == 2) { unsigned char r = 0; for (int b = 0; b < 8; b++) if (c & (1 << b)) r |= (unsigned char)(0x80 >> b); c = r; }
        bits = bits << 8 | c;
    }
    while (!(bits & 1)) bits >>= 1;
    return (bits & 0xFFFFFF) == 0x001001;
}

/* ---- pick lists ---- */
int x9_pick_read(const char *path, X9Addr **list)
{
    FILE *fp = x9_fopen(path, "r");
    *list = NULL;
    if (!fp) return -1;
    char line[1024];
    int n = 0, cap = 0;
    while (fgets(line, sizeof line, fp)) {
        X9Addr a;
        if (sscanf(line, " %d , %d , %d", &a.cl, &a.bu, &a.it) != 3) continue;
        if (n == cap) { cap = cap ? cap * 2 : 32; *list = realloc(*list, cap * sizeof **list); }
        (*list)[n++] = a;
    }
    fclose(fp);
    return n;
}

int x9_pick_has(const X9Addr *list, int n, int cl, int bu, int it)
{
    for (int i = 0; i < n; i++) if (list[i].cl == cl && list[i].bu == bu && list[i].it == it) return 1;
    return 0;
}

void x9_pick_line(FILE *fp, int cl, int bu, int it, const char *problems)
{
    fprintf(fp, "%d,%d,%d,%s\n", cl, bu, it, problems ? problems : "");
}
