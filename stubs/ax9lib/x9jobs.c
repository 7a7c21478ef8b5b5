/* x9jobs.c: entry points of the stand-in for the native X9 engine (see ax9lib.h) that the
 * program's own jobs reach: work folder, trace, messages, licence (always refused), versions,
 * file header, the qualifier, bad characters, 937-to-937 conversion and correction, item lists.
 * What needs an image engine (decompression, darkness, spot noise, skew, corners, MICR reading,
 * print-ready drawing) is not done, and the qualifier's report says so. */
#include <stdlib.h>
#include <string.h>
#include <math.h>
#include <stdarg.h>
#include "x9rec.h"

/* ---- work folder, trace, messages ---- */
int ax9SetWorkDir(const char *workDir)
{
    snprintf(x9_workdir, sizeof x9_workdir, "%s", workDir ? workDir : "");
    return X9_OK;
}

int x9TraceEnable(int state, const char *fileName)
{
    if (fileName && *fileName) snprintf(x9_tracefile, sizeof x9_tracefile, "%s", fileName);
    x9_traceon = state != 0;
    x9_trace(0, "trace on");
    return X9_OK;
}

int x9TraceMessage(const char *traceMessage) { x9_trace(0, "%s", traceMessage ? traceMessage : ""); return X9_OK; }
int x9TraceError(const char *traceMessage) { x9_trace(1, "%s", traceMessage ? traceMessage : ""); return X9_OK; }

int ax9MessageText(int messageNumber, X9Parameters *param)
{
    const char *t = x9_message(messageNumber);
    if (!t) return X9_ERROR;
    x9_data_clear(param);
    x9_data(param, "%s", t);
    return X9_OK;
}

/* ---- licence: the stand-in grants none ---- */
int ax9GetLicenseInfo(int *nExpdate, NativeLicData *lic)
{
    memset(lic, 0, sizeof *lic);
    *nExpdate = -1;
    return X9_OK;
}

int ax9GetAmplibLicenseInfo(NativeLicData *lic)
{
    memset(lic, 0, sizeof *lic);
    return X9_OK;
}

int ax9GetLicenseAvailability(int product, int *infoType, int infoSize, char *info)
{
    *infoType = 2; /* NotAvailable */
    if (info && infoSize > 0)
        snprintf(info, infoSize, "No licence is available for product %d: the stand-in X9 engine grants none, so the program runs as its free version.", product);
    return X9_OK;
}

int ax9RoamingUsersAvailable(int nProductCode, int *bRoamingEnvironment, int *nAvailable)
{
    (void)nProductCode;
    *bRoamingEnvironment = 0;
    *nAvailable = 0;
    return X9_OK;
}

/* Answers 0 (refused) whatever the file and keys are. */
int ax9SecurityEnableAppsFile(const char *fileName, int product, const char *userDefName, uint64_t p1, uint64_t p2)
{
    x9_trace(1, "security file %s for product %d refused", fileName ? fileName : "", product);
    (void)userDefName; (void)p1; (void)p2;
    return 0;
}

/* ---- versions ---- */
static void version(char *name, const char *what, int *m1, int *m2, int *n1, int *n2)
{
    if (name) strcpy(name, what);
    *m1 = 1; *m2 = 0; *n1 = 0; *n2 = 0;
}

int ax9GetFileVersion(char *name, int *major1, int *major2, int *minor1, int *minor2)
{
    version(name, "X9 engine stand-in 1.0.0.0", major1, major2, minor1, minor2);
    return X9_OK;
}

int ax9GetAmplibFileVersionInfo(char *name, int *fileVersion, int *major1, int *major2, int *minor1, int *minor2)
{
    version(name, "Image library stand-in 1.0.0.0", major1, major2, minor1, minor2);
    *fileVersion = 1;
    return X9_OK;
}

/* The tens of a record 61 format number mark a variant of the format in its units. */
int x9BaseFormat(int inFormat) { return inFormat % 10; }

/* ---- file header ---- */
static void field(const X9Rec *r, int pos, int len, char *out)
{
    x9_get(r, pos, len, out);
    for (int i = len - 1; i >= 0 && out[i] == ' '; i--) out[i] = 0;
}

int ax9HeaderInFile(X9Parameters *param, const char *SourceFileName, char *testFileIndicator, char *immediateDestinationRouting,
    char *immediateOriginRouting, char *immediateDestinationName, char *immediateOriginName, char *fileCreationDate,
    char *fileCreationTime, char *fileIdModifier)
{
    int rc;
    X9File *f = x9_read(SourceFileName, &rc);
    if (!f) return rc;
    if (f->hdr != 0 || f->rec[0].len < 80) { x9_free(f); return X9_IOERROR; }
    const X9Rec *r = &f->rec[0];
    field(r, 5, 1, testFileIndicator);
    field(r, 6, 9, immediateDestinationRouting);
    field(r, 15, 9, immediateOriginRouting);
    field(r, 37, 18, immediateDestinationName);
    field(r, 55, 18, immediateOriginName);
    field(r, 24, 8, fileCreationDate);
    field(r, 32, 4, fileCreationTime);
    field(r, 73, 1, fileIdModifier);
    x9_free(f);
    (void)param;
    return X9_OK;
}

/* ---- the qualifier ---- */
enum {
    TTP_COMPRESSION = 0x1, TTP_RESOLUTION = 0x2, TTP_DIMENSION = 0x4, TTP_IMAGEMISSING = 0x8, TTP_X937FORMAT = 0x10,
    TTP_DATATYPE = 0x20, TTP_MISSMATCH = 0x40, TTP_SUBFILE = 0x80, TTP_COMPRESSIONG4 = 0x100, TTP_MULTISTRIP = 0x200,
    TTP_RESOLUTION200 = 0x400, TTP_FILL = 0x800, TTP_ENDIAN = 0x1000, TTP_BW = 0x4000, TTP_TAGSMISSING = 0x8000,
    TTP_ORIENTATION = 0x10000, TTP_COMPRESSEDSIZE = 0x20000, TTP_TIFFOPTIONS = 0x40000, TTP_NOTTIFF = 0x80000,
    TTP_NOTEOFB = 0x100000, TTP_PHOTOINTERP = 0x200000, TTP_DECOMPRESSION = 0x400000, TTP_DECOMPSUCCESS = 0x800000,
    TTP_MICRMISMATCH = 0x1000000, TTP_PRINTREADYTEST = 0x2000000, TTP_EXCHANGENOTBALANCED = 0x4000000,
    TTP_DARKNESS = 0x8000000, TTP_FILETYPE = 0x10000000, TTP_PRIVATETAGS = 0x20000000
};

/* Problems found on one item: "KEY text; KEY text". The keys name the test; the kind of each
 * decides the result code. Keys the record-level correction mends are listed in mendable. */
enum { K_FORMAT, K_MISMATCH, K_MISSING, K_PROFILE, K_KINDS };
static const char *mendable[] = { "X937LENGTH", "X937ADDENDA", "MISSMATCH", "ENDIAN", NULL };

typedef struct { char text[2048]; int kinds[K_KINDS]; int n; } Problems;

static void problem(Problems *pr, int kind, const char *key, const char *fmt, ...)
{
    size_t l = strlen(pr->text);
    if (l + 16 >= sizeof pr->text) return;
    va_list ap;
    va_start(ap, fmt);
    l += snprintf(pr->text + l, sizeof pr->text - l, "%s%s ", l ? "; " : "", key);
    if (l < sizeof pr->text) vsnprintf(pr->text + l, sizeof pr->text - l, fmt, ap);
    va_end(ap);
    pr->kinds[kind]++;
    pr->n++;
}

static void xml(FILE *fp, const char *s)
{
    for (; *s; s++) {
        if (*s == '<') fputs("&lt;", fp);
        else if (*s == '>') fputs("&gt;", fp);
        else if (*s == '&') fputs("&amp;", fp);
        else if (*s == '"') fputs("&quot;", fp);
        else if ((unsigned char)*s >= 0x20 && (unsigned char)*s < 0x7F) fputc(*s, fp);
    }
}

/* Record format of one record: length and the fields' kinds. */
static void check_record(const X9Rec *r, int index, Problems *pr)
{
    int n;
    const X9FieldDef *defs = x9_fielddefs(&n);
    if (r->type != 52 && r->type != 68 && r->len != 80)
        problem(pr, K_FORMAT, "X937LENGTH", "record %d (type %02d) is %ld characters, not 80", index + 1, r->type, r->len);
    for (int i = 0; i < n; i++) {
        if (defs[i].type != r->type || defs[i].kind == 'A') continue;
        char v[32];
        x9_get(r, defs[i].pos, defs[i].len, v);
        int digits = strspn(v, "0123456789") == (size_t)defs[i].len, blank = strspn(v, " ") == (size_t)defs[i].len;
        if (!digits && !(blank && defs[i].kind == 'n'))
            problem(pr, K_FORMAT, "X937FORMAT", "record %d (type %02d) field %d %s is not numeric: '%s'", index + 1, r->type,
                    defs[i].field, defs[i].name, v);
    }
}

/* Order of the control structure: which record types may follow which. */
static int order_ok(int prev, int t)
{
    static const int known[] = { 1, 10, 20, 25, 26, 27, 28, 31, 32, 33, 34, 35, 40, 41, 50, 52, 54, 61, 62, 68, 70, 85, 90, 99 };
    int k = 0;
    for (size_t i = 0; i < sizeof known / sizeof known[0]; i++) if (known[i] == t) k = 1;
    if (!k) return 0;
    switch (t) {
    case 1: return prev < 0;
    case 10: return prev == 1 || prev == 90;
    case 20: return prev == 10 || prev == 70;
    case 90: return prev == 10 || prev == 70;
    case 99: return prev == 90;
    case 70: return prev != 1 && prev != 10 && prev != 90 && prev != 99 && prev != 70 && prev >= 0;
    default: return prev != 1 && prev != 10 && prev != 90 && prev != 99 && prev != 70 && prev >= 0;
    }
}

typedef struct {
    const X9ExchangeParameters *x;
    FILE *ana;
    int personal;
} QualCtx;

/* The tests of one image (side 0 front, 1 back); returns its width and height in inches. */
static void check_image(QualCtx *q, const X9Item *it, int side, unsigned char *img, long len, Problems *pr, double *win, double *hin)
{
    const X9ExchangeParameters *x = q->x;
    int m = x->nUsageMask;
    const char *sn = side ? "back" : "front";
    X9Tiff t;
    *win = *hin = -1;
    if (len <= 0) {
        if (m & TTP_IMAGEMISSING) problem(pr, K_MISSING, "IMAGEMISSING", "%s image has no data", sn);
        return;
    }
    if (x9_tiff_read(img, len, &t) != 0) {
        if (m & (TTP_NOTTIFF | TTP_IMAGEMISSING)) problem(pr, K_MISSING, "NOTTIFF", "%s image is not a TIFF image", sn);
        if (q->ana) fprintf(q->ana, "%d,%d,%d,%s,%ld,not TIFF\n", it->cl, it->bu, it->it, sn, len);
        return;
    }
    double xr = t.resunit == 3 ? t.xres * 2.54 : t.xres, yr = t.resunit == 3 ? t.yres * 2.54 : t.yres;
    if (xr > 0) *win = t.width / xr;
    if (yr > 0) *hin = t.height / yr;
    int eofb = x9_tiff_eofb(img, len, &t);
    if (q->ana)
        fprintf(q->ana, "%d,%d,%d,%s,%ld,%s,%ld,%ld,%.0f,%.0f,%.2f,%.2f,%d,%d,%d,%d,%d,%d,%d,%d\n", it->cl, it->bu, it->it, sn, len,
                t.motorola ? "MM" : "II", t.width, t.height, xr, yr, *win, *hin, t.compression, t.bps, t.photometric, t.fill,
                t.orientation, t.nstrips, t.subfile, eofb);
    if ((m & TTP_COMPRESSION) && t.compression <= 1) problem(pr, K_PROFILE, "COMPRESSION", "%s image is not compressed", sn);
    if ((m & TTP_COMPRESSIONG4) && t.compression != 4)
        problem(pr, K_PROFILE, "COMPRESSIONG4", "%s image compression is %d, not CCITT Group 4", sn, t.compression);
    if ((m & TTP_NOTEOFB) && t.compression == 4 && !eofb) problem(pr, K_PROFILE, "NOTEOFB", "%s image strip does not end with EOFB", sn);
    if ((m & TTP_RESOLUTION) && (xr != yr || (fabs(xr - 200) > 0.5 && fabs(xr - 240) > 0.5)))
        problem(pr, K_PROFILE, "RESOLUTION", "%s image resolution %.0f x %.0f is not 200 or 240 dpi", sn, xr, yr);
    if ((m & TTP_RESOLUTION200) && (fabs(xr - 200) > 0.5 || fabs(yr - 200) > 0.5))
        problem(pr, K_PROFILE, "RESOLUTION200", "%s image resolution %.0f x %.0f is not 200 dpi", sn, xr, yr);
    if (m & TTP_DIMENSION) {
        double w0 = q->personal ? x->dblMinWidthPersonal : x->dblMinWidth, h0 = q->personal ? x->dblMinHeightPersonal : x->dblMinHeight;
        double w1 = q->personal ? x->dblMaxWidthPersonal : x->dblMaxWidth, h1 = q->personal ? x->dblMaxHeightPersonal : x->dblMaxHeight;
        if (*win < 0 || *hin < 0) problem(pr, K_PROFILE, "DIMENSION", "%s image has no resolution to measure it by", sn);
        else if (*win < w0 || *hin < h0 || (w1 > 0 && *win > w1) || (h1 > 0 && *hin > h1))
            problem(pr, K_PROFILE, "DIMENSION", "%s image is %.2f x %.2f in, outside %.2f-%.2f x %.2f-%.2f in%s", sn, *win, *hin, w0, w1, h0, h1,
                    q->personal ? " (personal check)" : "");
    }
    if (m & TTP_COMPRESSEDSIZE) {
        int lo = side ? x->nBackCompressedMinSize : x->nFrontCompressedMinSize, hi = side ? x->nBackCompressedMaxSize : x->nFrontCompressedMaxSize;
        if (len < lo || (hi > 0 && len > hi))
            problem(pr, K_PROFILE, "COMPRESSEDSIZE", "%s image is %ld bytes, outside %d-%d", sn, len, lo, hi);
    }
    if ((m & TTP_BW) && t.bps != 1) problem(pr, K_PROFILE, "BW", "%s image has %d bits per sample, not 1", sn, t.bps);
    if ((m & TTP_PHOTOINTERP) && t.photometric != 0)
        problem(pr, K_PROFILE, "PHOTOINTERP", "%s image photometric interpretation is %d, not 0 (white is zero)", sn, t.photometric);
    if ((m & TTP_FILL) && t.fill != 1) problem(pr, K_PROFILE, "FILL", "%s image fill order is %d, not 1", sn, t.fill);
    if ((m & TTP_ORIENTATION) && t.orientation != 1) problem(pr, K_PROFILE, "ORIENTATION", "%s image orientation is %d, not 1", sn, t.orientation);
    if ((m & TTP_MULTISTRIP) && (t.nstrips != 1 || (t.rowsperstrip && t.rowsperstrip < t.height)))
        problem(pr, K_PROFILE, "MULTISTRIP", "%s image is not one strip", sn);
    if ((m & TTP_ENDIAN) && t.motorola) problem(pr, K_PROFILE, "ENDIAN", "%s image byte order is Motorola (MM), not Intel (II)", sn);
    if (m & TTP_TAGSMISSING) {
        static const int required[] = { 254, 256, 257, 258, 259, 262, 273, 278, 279, 282, 283, 296 };
        char miss[128] = "";
        for (size_t i = 0; i < sizeof required / sizeof required[0]; i++)
            for (int k = 0; k < 15; k++)
                if (x9_tifftags[k] == required[i] && !(t.tags & (1u << k))) sprintf(miss + strlen(miss), " %d", required[i]);
        if (*miss) problem(pr, K_PROFILE, "TAGSMISSING", "%s image lacks tags%s", sn, miss);
    }
    if ((m & TTP_TIFFOPTIONS) && t.t6 != 0) problem(pr, K_PROFILE, "TIFFOPTIONS", "%s image T6 options are %d, not 0", sn, t.t6);
    if ((m & TTP_SUBFILE) && t.subfile != 0) problem(pr, K_PROFILE, "SUBFILE", "%s image subfile type is %d, not 0", sn, t.subfile);
    if ((m & TTP_PRIVATETAGS) && t.privatetags) problem(pr, K_PROFILE, "PRIVATETAGS", "%s image has %d private tags", sn, t.privatetags);
    if ((m & TTP_DATATYPE) && t.badtypes) problem(pr, K_PROFILE, "DATATYPE", "%s image has %d tags of a wrong data type", sn, t.badtypes);
}

/* A routing number passes the ABA check digit test (weights 3 7 1). */
static int aba_ok(const char *r9)
{
    static const int w[9] = { 3, 7, 1, 3, 7, 1, 3, 7, 1 };
    int s = 0;
    for (int i = 0; i < 9; i++) { if (r9[i] < '0' || r9[i] > '9') return 0; s += (r9[i] - '0') * w[i]; }
    return s % 10 == 0;
}

static void check_item(QualCtx *q, const X9File *f, int ix, Problems *pr)
{
    const X9Item *it = &f->item[ix];
    const X9ExchangeParameters *x = q->x;
    int m = x->nUsageMask, addenda = 0, last50 = -1, have52 = 0;
    int seen[2] = { 0, 0 };
    double w[2] = { -1, -1 }, h[2] = { -1, -1 };
    const X9Rec *d = &f->rec[it->rec0];
    char route[10], aux[16];
    x9_get(d, d->type == 25 ? 19 : 3, 9, route);
    x9_get(d, 3, 15, aux);
    if ((m & TTP_MICRMISMATCH) && !aba_ok(route)) /* from record data: the routing number against its check digit */
        problem(pr, K_FORMAT, "MICRMISMATCH", "routing number %s fails its check digit", route);
    q->personal = (x->dblMaxWidthPersonal > 0 || x->dblMaxHeightPersonal > 0) &&
                  (d->type == 25 && (strspn(aux, " ") == 15 || (x->nTreatNonABAasPersonal && !aba_ok(route))));
    for (int k = 0; k < it->nrec; k++) {
        int ri = it->rec0 + k;
        const X9Rec *r = &f->rec[ri];
        if (m & TTP_X937FORMAT) check_record(r, ri, pr);
        if (r->type >= 26 && r->type <= 28) addenda++;
        if (r->type >= 32 && r->type <= 35) addenda++;
        if (r->type == 50) {
            if (last50 >= 0 && !have52 && (m & TTP_MISSMATCH)) problem(pr, K_MISMATCH, "MISSMATCH", "record %d (50) has no 52 image data", last50 + 1);
            last50 = ri; have52 = 0;
        }
        if (r->type != 52) continue;
        unsigned char *img = NULL;
        long len = 0;
        if (x9_image(r, &img, &len) != 0) {
            if (m & TTP_X937FORMAT) problem(pr, K_FORMAT, "X937FORMAT", "record %d (52) is malformed", ri + 1);
            continue;
        }
        if (last50 < 0 || have52) {
            if (m & TTP_MISSMATCH) problem(pr, K_MISMATCH, "MISSMATCH", "record %d (52) follows no 50 record", ri + 1);
            continue;
        }
        have52 = 1;
        const X9Rec *v = &f->rec[last50];
        int side = v->len > 31 && v->d[31] == '1';
        long size = x9_num(v, 25, 7);
        if ((m & TTP_MISSMATCH) && size != len)
            problem(pr, K_MISMATCH, "MISSMATCH", "%s image is %ld bytes but record %d (50) says %ld", side ? "back" : "front", len, last50 + 1, size);
        seen[side] = 1;
        check_image(q, it, side, img, len, pr, &w[side], &h[side]);
    }
    if (last50 >= 0 && !have52 && (m & TTP_MISSMATCH)) problem(pr, K_MISMATCH, "MISSMATCH", "record %d (50) has no 52 image data", last50 + 1);
    if (m & TTP_IMAGEMISSING)
        for (int s = 0; s < 2; s++)
            if (!seen[s]) problem(pr, K_MISSING, "IMAGEMISSING", "%s image is missing", s ? "back" : "front");
    if ((m & TTP_DIMENSION) && w[0] > 0 && w[1] > 0) {
        if (x->dblFrontBackDiffMaxWidth > 0 && fabs(w[0] - w[1]) > x->dblFrontBackDiffMaxWidth)
            problem(pr, K_PROFILE, "DIMENSION", "front and back widths differ by %.2f in", fabs(w[0] - w[1]));
        if (x->dblFrontBackDiffMaxHeight > 0 && fabs(h[0] - h[1]) > x->dblFrontBackDiffMaxHeight)
            problem(pr, K_PROFILE, "DIMENSION", "front and back heights differ by %.2f in", fabs(h[0] - h[1]));
    }
    long want = x9_num(d, d->type == 25 ? 77 : 43, 2);
    if ((m & TTP_X937FORMAT) && want >= 0 && want != addenda)
        problem(pr, K_FORMAT, "X937ADDENDA", "addendum count is %ld but the item has %d addenda", want, addenda);
}

static const char *untested[] = { "decompression", "image darkness", "spot noise", "skew", "torn corners", "MICR read and match", "print readiness" };

int ax9ExchangeReady4(const char *fileName, X9Parameters *param, X9Parameters2 *param2, X9ExchangeParameters *x)
{
    int rc, m = x->nUsageMask, kinds[K_KINDS] = { 0 }, fileFormat = 0, fileType = 0, balanced = 1;
    char msg[2048] = "";
    (void)param2;
    x->nPickCount = 0;
    x9_data_clear(param);
    X9File *f = x9_read(fileName, &rc);
    if (!f) {
        x9_data(param, "%s: %s\n", fileName ? fileName : "", x9_message(rc));
        return rc;
    }
    FILE *pick = x9_fopen(param->szPickFileName, "w"), *rep = x9_fopen(param->szReportFileName, "w"), *ana = x9_fopen(x->szAnalysisFileName, "w");
    QualCtx q = { x, ana, 0 };
    if (ana) fputs("CashLetter,Bundle,Item,Side,Bytes,ByteOrder,Width,Height,XResolution,YResolution,WidthInches,HeightInches,"
                   "Compression,BitsPerSample,Photometric,FillOrder,Orientation,Strips,SubfileType,EOFB\n", ana);
    if (rep) {
        fputs("<?xml version=\"1.0\" encoding=\"UTF-8\"?>\n<X9QualifierReport>\n  <File name=\"", rep);
        xml(rep, fileName);
        fprintf(rep, "\" records=\"%d\" cashLetters=\"%d\" bundles=\"%d\" items=\"%d\" encoding=\"%s\" byteOrder=\"%s\"/>\n", f->nrec,
                f->ncl, f->nbundle, f->nitem, f->ebcdic ? "EBCDIC" : "ASCII", f->motorola ? "Motorola" : "Intel");
        fprintf(rep, "  <Settings usageMask=\"0x%08X\" usageMaskIqa=\"0x%08X\" minWidth=\"%.2f\" minHeight=\"%.2f\" maxWidth=\"%.2f\" "
                "maxHeight=\"%.2f\" frontMinSize=\"%d\" frontMaxSize=\"%d\" backMinSize=\"%d\" backMaxSize=\"%d\" shouldBeByte=\"%d\" "
                "shouldBeChar=\"%d\"/>\n  <FileProblems>\n", m, x->nUsageMaskIqa, x->dblMinWidth, x->dblMinHeight, x->dblMaxWidth,
                x->dblMaxHeight, x->nFrontCompressedMinSize, x->nFrontCompressedMaxSize, x->nBackCompressedMinSize,
                x->nBackCompressedMaxSize, x->eShouldBeByte, x->eShouldBeChar);
    }
    /* File-level tests */
    Problems fp = { "", { 0 }, 0 };
    if (m & TTP_FILETYPE) {
        if ((x->eShouldBeChar == 1 || x->eShouldBeChar == 2) && (x->eShouldBeChar == 1) != f->ebcdic)
            problem(&fp, K_FORMAT, "FILETYPE", "data is %s, not %s", f->ebcdic ? "EBCDIC" : "ASCII", f->ebcdic ? "ASCII" : "EBCDIC"), fileType = 1;
        if ((x->eShouldBeByte == 1 || x->eShouldBeByte == 2) && (x->eShouldBeByte == 2) != f->motorola)
            problem(&fp, K_FORMAT, "FILETYPE", "record lengths are %s, not %s", f->motorola ? "Motorola" : "Intel", f->motorola ? "Intel" : "Motorola"), fileType = 1;
    }
    if ((m & TTP_EXCHANGENOTBALANCED) && x9_check_balance(f, msg, sizeof msg) > 0) {
        balanced = 0;
        problem(&fp, K_FORMAT, "EXCHANGENOTBALANCED", "the file does not balance: %s", msg);
    }
    if (m & TTP_X937FORMAT) {
        for (int i = 0, prev = -1; i < f->nrec; prev = f->rec[i].type, i++) {
            if (!order_ok(prev, f->rec[i].type))
                problem(&fp, K_FORMAT, "X937FORMAT", "record %d (type %02d) is out of order or unknown", i + 1, f->rec[i].type), fileFormat = 1;
            if (f->rec[i].item < 0) {
                int before = fp.n;
                check_record(&f->rec[i], i, &fp);
                if (fp.n > before) fileFormat = 1;
            }
        }
        if (f->nrec == 0 || f->rec[f->nrec - 1].type != 99) problem(&fp, K_FORMAT, "X937FORMAT", "the file does not end with a 99 record"), fileFormat = 1;
    }
    if (rep && fp.n) { fputs("    <Problem>", rep); xml(rep, fp.text); fputs("</Problem>\n", rep); }
    if (rep) fputs("  </FileProblems>\n  <Items>\n", rep);
    /* Items */
    int stopped = 0, tested = 0;
    for (int i = 0; i < f->nitem && !stopped; i++) {
        const X9Item *it = &f->item[i];
        if (x9_progress(param, f->nitem, i + 1, "Testing items")) { stopped = 1; break; }
        Problems pr = { "", { 0 }, 0 };
        check_item(&q, f, i, &pr);
        tested++;
        if (!pr.n) continue;
        x->nPickCount++;
        for (int k = 0; k < K_KINDS; k++) kinds[k] += pr.kinds[k];
        if (pick) x9_pick_line(pick, it->cl, it->bu, it->it, pr.text);
        if (rep) {
            fprintf(rep, "    <Item cashLetter=\"%d\" bundle=\"%d\" item=\"%d\" amount=\"%lld\"><Problem>", it->cl, it->bu, it->it, x9_item_amount(f, i));
            xml(rep, pr.text);
            fputs("</Problem></Item>\n", rep);
        }
    }
    if (rep) {
        fputs("  </Items>\n  <NotTested>", rep);
        for (size_t k = 0; k < sizeof untested / sizeof untested[0]; k++) fprintf(rep, "%s%s", k ? ", " : "", untested[k]);
        fputs(": these need an image engine, which the stand-in X9 engine does not have</NotTested>\n", rep);
    }
    /* Result: the file's own failures first, then the kind of item failure that counts most */
    rc = X9_OK;
    if (stopped) rc = X9_STOPPED;
    else if (fileType) rc = X9_FILETYPE;
    else if (!balanced) rc = X9_NOTBALANCED;
    else if (kinds[K_MISSING]) rc = X9_IMAGEMISSING;
    else if (kinds[K_PROFILE]) rc = X9_IMAGEPROFILE;
    else if (kinds[K_MISMATCH]) rc = X9_ITEMMISMATCH;
    else if (kinds[K_FORMAT] || fileFormat) rc = X9_ITEMFORMAT;
    if (rep) {
        fprintf(rep, "  <Totals itemsTested=\"%d\" nonConforming=\"%d\" balanced=\"%s\" result=\"%d\">", tested, x->nPickCount, balanced ? "yes" : "no", rc);
        xml(rep, x9_message(rc));
        fputs("</Totals>\n</X9QualifierReport>\n", rep);
        fclose(rep);
    }
    if (pick) fclose(pick);
    if (ana) fclose(ana);
    x9_data(param, "File: %s (%s, %s)\nItems tested: %d of %d\nNon-conforming items: %d\n", x9_basename(fileName),
            f->ebcdic ? "EBCDIC" : "ASCII", f->motorola ? "Motorola" : "Intel", tested, f->nitem, x->nPickCount);
    if (fp.n) x9_data(param, "File problems: %s\n", fp.text);
    if (x->nPickCount) x9_data(param, "Item problems: %d format, %d image record mismatch, %d missing image, %d image profile\n",
                               kinds[K_FORMAT], kinds[K_MISMATCH], kinds[K_MISSING], kinds[K_PROFILE]);
    if (m & (TTP_DECOMPRESSION | TTP_DECOMPSUCCESS | TTP_MICRMISMATCH | TTP_DARKNESS | TTP_PRINTREADYTEST) || x->nUsageMaskIqa)
        x9_data(param, "Not tested (needs an image engine): decompression, darkness, spot noise, skew, corners, MICR, print readiness\n");
    x9_data(param, "Result %d: %s\n", rc, x9_message(rc));
    x9_free(f);
    return rc;
}

/* ---- bad characters ---- */
int ax9BadCharCorrectionEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2, X9EndorseParameters *endorse, X9Conversions *conversions)
{
    int rc, count = 0, records = 0, listed = 0;
    (void)param2; (void)endorse;
    x9_data_clear(param);
    X9File *f = x9_read(fileName, &rc);
    if (!f) { x9_data(param, "%s: %s\n", fileName ? fileName : "", x9_message(rc)); return rc; }
    char where[X9_MAXDATA] = "";
    for (int i = 0; i < f->nrec; i++) {
        X9Rec *r = &f->rec[i];
        long sp[3][2];
        int n = x9_char_spans(r, sp), bad = 0;
        if (i % 64 == 0 && x9_progress(param, f->nrec, i + 1, "Checking characters")) { x9_free(f); return X9_STOPPED; }
        for (int s = 0; s < n; s++)
            for (long j = sp[s][0]; j < sp[s][1]; j++) {
                if (r->d[j] >= 0x20 && r->d[j] < 0x7F) continue;
                if (listed++ < 40 && strlen(where) + 64 < sizeof where)
                    sprintf(where + strlen(where), "Record %d (type %02d) position %ld: 0x%02X\n", i + 1, r->type, j + 1,
                            f->ebcdic ? x9_a2e(r->d[j]) : r->d[j]);
                r->d[j] = '*';
                bad++;
            }
        count += bad;
        records += bad > 0;
    }
    x9_data(param, "Bad characters: %d in %d records of %s\n", count, records, x9_basename(fileName));
    x9_data(param, "%s", where);
    if (param->szDestFileName[0]) {
        int eb = conversions && conversions->convertToChar ? conversions->convertToChar == 1 : f->ebcdic;
        int mo = conversions && conversions->convertToByte ? conversions->convertToByte == 2 : f->motorola;
        rc = x9_write(f, param->szDestFileName, eb, mo);
        if (rc == X9_OK) x9_data(param, "Written with each bad character replaced by *: %s\n", param->szDestFileName);
    }
    x9_free(f);
    return rc != X9_OK ? rc : count ? X9_BADCHARS : X9_OK;
}

/* ---- 937 to 937 conversion and correction ---- */
/* The ABA check digit of an 8-digit routing number, or -1. */
static int check_digit(const char *r8)
{
    static const int w[8] = { 3, 7, 1, 3, 7, 1, 3, 7 };
    int s = 0;
    for (int i = 0; i < 8; i++) { if (r8[i] < '0' || r8[i] > '9') return -1; s += (r8[i] - '0') * w[i]; }
    return (10 - s % 10) % 10;
}

int ax9Read937Write937_3(const char *fileName, X9Parameters *param, X9Parameters2 *param2, X9Conversions *conversions)
{
    int rc, lengths = 0, sizes = 0, addenda = 0, images = 0, micrDone = 0, micrLeft = 0;
    char out[X9_MAXPATH * 2], left[1024] = "";
    x9_data_clear(param);
    X9File *f = x9_read(fileName, &rc);
    if (!f) { x9_data(param, "%s: %s\n", fileName ? fileName : "", x9_message(rc)); return rc; }
    int eb = conversions->convertToChar == 1 || conversions->convertToChar == 2 ? conversions->convertToChar == 1 : f->ebcdic;
    int mo = conversions->convertToByte == 1 || conversions->convertToByte == 2 ? conversions->convertToByte == 2 : f->motorola;
    int tiffmm = conversions->convertTiffToByte == 2, tiffswap = param->bConvertImages && (conversions->convertTiffToByte == 1 || tiffmm);
    X9Addr *list = NULL;
    int nlist = 0;
    if (param2->bCorrectMicr && (nlist = x9_pick_read(param->szAuxFileName, &list)) < 0) {
        x9_data(param, "The pick list %s can't be read\n", param->szAuxFileName);
        x9_free(f);
        return X9_IOERROR;
    }
    for (int i = 0; i < f->nrec; i++) {
        X9Rec *r = &f->rec[i];
        if (i % 64 == 0 && x9_progress(param, f->nrec, i + 1, "Converting records")) { x9_free(f); free(list); return X9_STOPPED; }
        if (r->type != 52 && r->type != 68 && r->len != 80) { /* records padded or cut to 80 characters */
            r->d = realloc(r->d, 80);
            if (r->len < 80) memset(r->d + r->len, ' ', 80 - r->len);
            r->len = 80;
            lengths++;
        }
        unsigned char *img;
        long len;
        if (r->type != 52 || x9_image(r, &img, &len) != 0) continue;
        X9Tiff t;
        if (tiffswap && x9_tiff_read(img, len, &t) == 0 && t.motorola != tiffmm && x9_tiff_swap(img, len) == 0) images++;
        for (int k = i - 1; k >= 0 && f->rec[k].item == r->item; k--) /* its 50 record gets the image's size */
            if (f->rec[k].type == 50) {
                if (x9_num(&f->rec[k], 25, 7) != len) { x9_putnum(&f->rec[k], 25, 7, len); sizes++; }
                break;
            }
    }
    for (int i = 0; i < f->nitem; i++) {
        X9Item *it = &f->item[i];
        X9Rec *d = &f->rec[it->rec0];
        int n = 0;
        for (int k = 1; k < it->nrec; k++) {
            int t = f->rec[it->rec0 + k].type;
            n += d->type == 25 ? (t >= 26 && t <= 28) : (t >= 32 && t <= 35);
        }
        int pos = d->type == 25 ? 77 : 43;
        if (x9_num(d, pos, 2) != n) { x9_putnum(d, pos, 2, n); addenda++; }
        if (!param2->bCorrectMicr || !x9_pick_has(list, nlist, it->cl, it->bu, it->it)) continue;
        /* From record data alone only the routing check digit can be mended; the rest needs the
         * MICR line read from the image. */
        char r8[9];
        x9_get(d, d->type == 25 ? 19 : 3, 8, r8);
        int cd = check_digit(r8);
        char have[2];
        x9_get(d, d->type == 25 ? 27 : 11, 1, have);
        if (cd >= 0 && have[0] != '0' + cd) { x9_putnum(d, d->type == 25 ? 27 : 11, 1, cd); micrDone++; }
        else {
            micrLeft++;
            if (strlen(left) + 24 < sizeof left) sprintf(left + strlen(left), " %d,%d,%d", it->cl, it->bu, it->it);
        }
    }
    char msg[1024];
    int fixed = x9_check_balance(f, msg, sizeof msg);
    x9_balance(f);
    x9_outname(param, fileName, "", out, sizeof out);
    rc = x9_write(f, out, eb, mo);
    x9_data(param, "Converted %s to %s (%s, %s): %d records, %d items\n", x9_basename(fileName), out, eb ? "EBCDIC" : "ASCII",
            mo ? "Motorola" : "Intel", f->nrec, f->nitem);
    if (lengths) x9_data(param, "Records set to 80 characters: %d\n", lengths);
    if (sizes) x9_data(param, "Image view data sizes set from the image data: %d\n", sizes);
    if (addenda) x9_data(param, "Addendum counts set: %d\n", addenda);
    if (images) x9_data(param, "TIFF images rewritten in %s byte order: %d\n", tiffmm ? "Motorola" : "Intel", images);
    if (fixed) x9_data(param, "Control record fields recomputed: %d\n", fixed);
    if (param->nVersion61Sour != param->nVersion61Dest || param2->Version68Sour != param2->Version68Dest)
        x9_data(param, "Records 61 and 68 are copied as they are (one layout known)\n");
    if (param2->bCorrectMicr)
        x9_data(param, "MICR: %d items corrected (routing check digit), %d not correctable from record data:%s\n", micrDone, micrLeft, left);
    x9_free(f);
    free(list);
    if (rc != X9_OK) return rc;
    return micrLeft ? X9_IMAGEPROFILE : X9_OK;
}

/* ---- item lists ---- */
/* Items of the qualifier's pick list whose problems the record-level correction can't mend. */
int ax9NotCorrectablePickList(const char *fileName, X9Parameters *param)
{
    FILE *in = x9_fopen(fileName, "r"), *out;
    if (!in) return X9_IOERROR;
    if (!(out = x9_fopen(param->szPickFileName, "w"))) { fclose(in); return X9_IOERROR; }
    char line[4096];
    int n = 0, total = 0;
    while (fgets(line, sizeof line, in)) {
        int cl, bu, it, at;
        if (sscanf(line, " %d , %d , %d ,%n", &cl, &bu, &it, &at) != 3) continue;
        total++;
        int hard = 0;
        for (char *p = strtok(line + at, ";\r\n"); p; p = strtok(NULL, ";\r\n")) {
            char key[32] = "";
            sscanf(p, " %31s", key);
            int ok = 0;
            for (int k = 0; mendable[k]; k++) if (!strcmp(key, mendable[k])) ok = 1;
            hard |= !ok;
        }
        if (hard) { fprintf(out, "%d,%d,%d,not correctable\n", cl, bu, it); n++; }
    }
    fclose(in);
    fclose(out);
    x9_data_clear(param);
    x9_data(param, "%d of %d listed items are not correctable\n", n, total);
    return X9_OK;
}

static int list_job(const char *fileName, X9Parameters *param, int copy)
{
    int rc;
    X9Addr *list;
    char out[X9_MAXPATH * 2];
    int n = x9_pick_read(param->szAuxFileName, &list);
    if (n < 0) return X9_IOERROR;
    X9File *f = x9_read(fileName, &rc);
    if (!f) { free(list); return rc; }
    char *keep = calloc(f->nitem + 1, 1);
    int kept = 0;
    for (int i = 0; i < f->nitem; i++) {
        keep[i] = x9_pick_has(list, n, f->item[i].cl, f->item[i].bu, f->item[i].it) == copy;
        kept += keep[i];
    }
    X9File *o = x9_subset(f, keep);
    x9_outname(param, fileName, "_COPY.937", out, sizeof out);
    rc = x9_write(o, out, f->ebcdic, f->motorola);
    x9_data_clear(param);
    x9_data(param, "%d of %d items written to %s\n", kept, f->nitem, out);
    x9_free(o); x9_free(f); free(keep); free(list);
    return rc;
}

int ax9CopyList(const char *fileName, X9Parameters *param) { return list_job(fileName, param, 1); }
int ax9DeleteList(const char *fileName, X9Parameters *param) { return list_job(fileName, param, 0); }
