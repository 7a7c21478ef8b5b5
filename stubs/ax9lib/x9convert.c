/* x9convert.c: stand-in X9 engine conversions between X9.37 and other forms (see x9util.h).
 * NSF (blob, SIT, MIT), MAL and SOP are formats only the engine's maker defines; the stand-in
 * writes (and, for NSF and MAL, reads back) its own plain forms of them:
 *  - CSV: one line per record, its fields in layout order (field 1 the type) separated by
 *    commas, quoted ("", quotes doubled) when a field holds a comma or quote, trailing spaces
 *    dropped. A 52 record gives fields 1-13, then the image reference key, the digital signature
 *    in hex and the image data in hex (blob) or the name of a TIFF file beside the CSV (SIT).
 *    Types without a known layout give the type and the rest of the record as it is.
 *  - NSF and MAL: a first line "X9NSF" or "X9MAL",destination routing,origin routing,business
 *    date,cash letter ID; then one line per item: cash letter,bundle,item,auxiliary on-us,EPC,
 *    payor routing (9),on-us,amount,sequence number,front image,back image, the images in hex
 *    (blob) or as names of TIFF files beside the list (SIT; MIT is written as SIT).
 *  - SOP: a plain text listing of the items of each bundle with the bundle, cash letter and
 *    file totals.
 *  - X9.180: XML with one element per record and one per field, images in hex; it follows the
 *    record layouts, not the X9.180 schema. */
#include <stdlib.h>
#include <string.h>
#include <time.h>
#include "x9util.h"

/* ---- CSV lines ---- */
static void csv_put(FILE *fp, const char *s, long n, int first)
{
    if (!first) fputc(',', fp);
    if (n < 0) { n = (long)strlen(s); while (n && s[n - 1] == ' ') n--; }
    int quote = memchr(s, ',', n) || memchr(s, '"', n) || memchr(s, '\n', n) || (n && s[n - 1] == ' ');
    if (quote) fputc('"', fp);
    for (long i = 0; i < n; i++) { if (s[i] == '"') fputc('"', fp); fputc(s[i], fp); }
    if (quote) fputc('"', fp);
}

/* Splits a line in place into at most max fields; the count. */
static int csv_split(char *line, char **fld, int max)
{
    int n = 0;
    char *s = line, *w;
    x9_trim(line);
    while (n < max) {
        fld[n++] = w = s;
        if (*s == '"') {
            for (s++; *s; s++) {
                if (*s == '"' && s[1] == '"') { *w++ = '"'; s++; }
                else if (*s == '"') { s++; break; }
                else *w++ = *s;
            }
        }
        while (*s && *s != ',') *w++ = *s++;
        int more = *s == ',';
        *w = 0;
        if (!more) break;
        s++;
    }
    return n;
}

/* A file name in a list is taken beside the list unless it is found as it is. */
static unsigned char *load_image(const char *name, const char *listPath, long *len)
{
    char p[X9_MAXPATH * 3];
    FILE *fp = x9_fopen(name, "rb");
    if (!fp) {
        x9_path(p, sizeof p, listPath);
        char *s = strrchr(p, '/');
        snprintf(s ? s + 1 : p, sizeof p - (s ? (size_t)(s + 1 - p) : 0), "%s", name);
        fp = x9_fopen(p, "rb");
    }
    if (!fp) return NULL;
    fseek(fp, 0, SEEK_END);
    *len = ftell(fp);
    fseek(fp, 0, SEEK_SET);
    unsigned char *d = malloc(*len + 1);
    if (fread(d, 1, *len, fp) != (size_t)*len) { free(d); d = NULL; }
    fclose(fp);
    return d;
}

/* Image data as hex (sit 0) or written to <path>_<n>.tif with its name put (sit 1). */
static void put_image(FILE *fp, const unsigned char *img, long n, const char *path, int sit, int *count)
{
    fputc(',', fp);
    if (!sit || n <= 0) { x9_hex(fp, img, n); return; }
    char name[X9_MAXPATH * 3];
    x9_path(name, sizeof name, path);
    snprintf(name + strlen(name), sizeof name - strlen(name), "_%d.tif", ++*count);
    FILE *t = x9_fopen(name, "wb");
    if (t) { fwrite(img, 1, n, t); fclose(t); }
    fputs(x9_basename(name), fp);
}

static unsigned char *get_image(const char *s, const char *path, long *n)
{
    *n = 0;
    if (!*s) return calloc(1, 1);
    int hex = strspn(s, "0123456789ABCDEFabcdef") == strlen(s) && strlen(s) % 2 == 0;
    return hex ? x9_unhex(s, n) : load_image(s, path, n);
}

int x9_csv_write(const X9File *f, const char *path, int sit)
{
    FILE *fp = x9_fopen(path, "w");
    int count = 0;
    if (!fp) return X9_IOERROR;
    for (int i = 0; i < f->nrec; i++) {
        const X9Rec *r = &f->rec[i];
        int pos, len, fl;
        char kind, v[X9_MAXDATA];
        if (x9_field(r, 1, &pos, &len, &kind) != 0) {
            fprintf(fp, "%02d", r->type);
            csv_put(fp, (const char *)r->d + 2, r->len - 2, 0);
        }
        for (fl = 1; (r->type != 52 || fl <= 13) && x9_field(r, fl, &pos, &len, &kind) == 0; fl++) {
            x9_get(r, pos, len, v);
            csv_put(fp, v, -1, fl == 1);
        }
        unsigned char *img; long n;
        if (r->type == 52 && x9_field(r, 15, &pos, &len, &kind) == 0 && x9_image(r, &img, &n) == 0) {
            x9_get(r, pos, len, v);
            csv_put(fp, v, -1, 0);
            fputc(',', fp);
            x9_hex(fp, r->d + pos - 1 + len + 5, img - 7 - (r->d + pos - 1 + len + 5));
            put_image(fp, img, n, path, sit, &count);
        }
        fputc('\n', fp);
    }
    return fclose(fp) == 0 ? X9_OK : X9_IOERROR;
}

X9File *x9_csv_read(const char *path, int *rc)
{
    FILE *fp = x9_fopen(path, "r");
    *rc = X9_IOERROR;
    if (!fp) return NULL;
    X9File *f = x9_new();
    char *line = NULL, *fld[64];
    size_t cap = 0;
    f->ebcdic = f->motorola = 1;
    while (getline(&line, &cap, fp) > 0) {
        int n = csv_split(line, fld, 64), type = atoi(fld[0]);
        if (!fld[0][0]) continue;
        X9Rec *r = x9_add_blank(f, type);
        int pos, len, fl;
        char kind;
        if (type == 52) { r->d = realloc(r->d, 117); memset(r->d + 80, ' ', 37); r->len = 117; }
        if (x9_field(r, 1, &pos, &len, &kind) != 0) {
            free(r->d);
            r->len = 2 + (n > 1 ? (long)strlen(fld[1]) : 0);
            r->d = malloc(r->len + 1);
            snprintf((char *)r->d, r->len + 1, "%02d%s", type, n > 1 ? fld[1] : "");
            continue;
        }
        for (fl = 2; fl <= n && (type != 52 || fl <= 13) && x9_field(r, fl, &pos, &len, &kind) == 0; fl++)
            x9_put(r, pos, len, fld[fl - 1]);
        if (type != 52) continue;
        long ns = 0, ni = 0, k = n > 13 ? (long)strlen(fld[13]) : 0;
        unsigned char *sig = n > 14 ? x9_unhex(fld[14], &ns) : calloc(1, 1);
        unsigned char *img = n > 15 ? get_image(fld[15], path, &ni) : calloc(1, 1);
        if (!sig || !img) { free(sig); free(img); x9_free(f); free(line); fclose(fp); return NULL; }
        unsigned char *d = malloc(118 + k + ns + ni);
        memcpy(d, r->d, 101);
        sprintf((char *)d + 101, "%04ld%s%05ld", k, k ? fld[13] : "", ns);
        memcpy(d + 110 + k, sig, ns);
        sprintf((char *)d + 110 + k + ns, "%07ld", ni);
        memcpy(d + 117 + k + ns, img, ni);
        free(r->d);
        r->d = d; r->len = 117 + k + ns + ni;
        free(sig); free(img);
    }
    free(line);
    fclose(fp);
    x9_index(f);
    *rc = f->nrec ? X9_OK : X9_IOERROR;
    if (!f->nrec) { x9_free(f); return NULL; }
    return f;
}

int ax9Read937WriteCsvEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2)
{
    int rc;
    char out[X9_MAXPATH * 2];
    X9File *f = x9_read(fileName, &rc);
    (void)param2;
    if (!f) return rc;
    x9_outname(param, fileName, ".csv", out, sizeof out);
    rc = x9_csv_write(f, out, param->eTiffOutput == 1);
    x9_free(f);
    return rc;
}

int ax9ReadCsvWrite937Ex(const char *fileName, X9Parameters *param, X9Parameters2 *param2, X9Conversions *conversions)
{
    int rc;
    char out[X9_MAXPATH * 2];
    X9File *f = x9_csv_read(fileName, &rc);
    (void)param2;
    if (!f) return rc;
    x9_outname(param, fileName, ".937", out, sizeof out);
    rc = x9_write_conv(f, out, conversions, 1);
    x9_free(f);
    return rc;
}

/* ---- NSF and MAL item lists ---- */
static int items_write(const char *fileName, X9Parameters *param, const char *tag, int sit)
{
    int rc, count = 0;
    char out[X9_MAXPATH * 2], v[4][32];
    X9File *f = x9_read(fileName, &rc);
    if (!f) return rc;
    x9_outname(param, fileName, tag[2] == 'N' ? ".nsf" : ".mal", out, sizeof out);
    FILE *fp = x9_fopen(out, "w");
    if (!fp) { x9_free(f); return X9_IOERROR; }
    const X9Rec *h = f->hdr >= 0 ? &f->rec[f->hdr] : NULL, *c = f->ncl && f->cl[0].hdr >= 0 ? &f->rec[f->cl[0].hdr] : NULL;
    x9_get(h ? h : &f->rec[0], 6, 9, v[0]); x9_get(h ? h : &f->rec[0], 15, 9, v[1]);
    x9_get(c ? c : &f->rec[0], 23, 8, v[2]); x9_get(c ? c : &f->rec[0], 45, 8, v[3]);
    fputs(tag, fp);
    for (int k = 0; k < 4; k++) csv_put(fp, v[k], -1, 0);
    fputc('\n', fp);
    for (int i = 0; i < f->nitem && rc == X9_OK; i++) {
        char route[32], onus[32], aux[32], amount[32], epc[4], seq[32];
        int ret = f->rec[f->item[i].rec0].type == 31;
        x9_micr(f, i, route, onus, aux, amount);
        x9_item_field(f, i, ret ? 31 : 25, ret ? 69 : 18, 1, epc);
        x9_item_field(f, i, ret ? 31 : 25, ret ? 54 : 58, 15, seq);
        fprintf(fp, "%d,%d,%d", f->item[i].cl, f->item[i].bu, f->item[i].it);
        const char *vals[] = { aux, epc, route, onus, amount, seq };
        for (int k = 0; k < 6; k++) csv_put(fp, vals[k], -1, 0);
        for (int side = 0; side < 2; side++) {
            unsigned char *img = NULL; long n = 0;
            int cur = -1;
            for (int k = 0; k < f->item[i].nrec; k++) {
                const X9Rec *r = &f->rec[f->item[i].rec0 + k];
                if (r->type == 50) cur = r->len >= 32 ? r->d[31] - '0' : -1;
                if (r->type == 52 && cur == side && !img) x9_image(r, &img, &n);
            }
            put_image(fp, img, img ? n : 0, out, sit, &count);
        }
        fputc('\n', fp);
        if (x9_stop(param, f->nitem, i + 1)) rc = X9_STOPPED;
    }
    if (fclose(fp) != 0 && rc == X9_OK) rc = X9_IOERROR;
    x9_free(f);
    return rc;
}

int ax9Read937WriteNsfBlob(const char *fileName, X9Parameters *param) { return items_write(fileName, param, "X9NSF", 0); }
int ax9Read937WriteNsfSit(const char *fileName, X9Parameters *param) { return items_write(fileName, param, "X9NSF", 1); }
int ax9Read937WriteNsfMit(const char *fileName, X9Parameters *param) { return items_write(fileName, param, "X9NSF", 1); }
int ax9Read937WriteMal(const char *fileName, X9Parameters *param) { return items_write(fileName, param, "X9MAL", param->eTiffOutput == 1); }

/* Verify: the file must read and balance before the NSF blob is written (mode and processes
 * don't change what the stand-in does). */
int ax9Verify937WriteNsfBlob(const char *fileName, int mode, int processes, X9Parameters *param)
{
    int rc;
    char msg[X9_MAXDATA];
    X9File *f = x9_read(fileName, &rc);
    (void)mode; (void)processes;
    if (!f) return rc;
    int diffs = x9_check_balance(f, msg, sizeof msg);
    x9_free(f);
    x9_data_clear(param);
    if (diffs) { x9_data(param, "%s", msg); return X9_NOTBALANCED; }
    return items_write(fileName, param, "X9NSF", 0);
}

static X9Rec *rec(X9File *o, int type, const char *text)
{
    X9Rec *r = x9_add_blank(o, type);
    x9_put(r, 3, 78, text);
    return r;
}

/* Builds an X9.37 file (EBCDIC, big-endian, unless conversions ask otherwise) from an NSF or MAL
 * item list: routings and date from the parameters when given, else from the list's first line;
 * sequence numbers from arSequence when given, else the list's. bFed changes nothing. */
static int items_read(const char *fileName, X9Parameters *param, X9Conversions *conversions)
{
    FILE *fp = x9_fopen(fileName, "r");
    if (!fp) return X9_IOERROR;
    char *line = NULL, *fld[16], dest[16], orig[16], date[16], clid[16], now[8], t[160];
    size_t cap = 0;
    int rc = X9_OK, lastcl = -1, lastbu = -1, nbu = 0;
    long long seq = x9_sequence(param);
    time_t tt = time(NULL);
    strftime(now, sizeof now, "%H%M", localtime(&tt));
    if (getline(&line, &cap, fp) <= 0 || csv_split(line, fld, 16) < 5 || (strcmp(fld[0], "X9NSF") && strcmp(fld[0], "X9MAL"))) {
        free(line); fclose(fp); return X9_IOERROR;
    }
    snprintf(dest, sizeof dest, "%.9s", param->szDestinationRouting[0] ? param->szDestinationRouting : fld[1]);
    snprintf(orig, sizeof orig, "%.9s", param->szCreatorRouting[0] ? param->szCreatorRouting : fld[2]);
    snprintf(date, sizeof date, "%.8s", param->szCreatorDate[0] ? param->szCreatorDate : fld[3]);
    snprintf(clid, sizeof clid, "%.8s", param->szCashLetterID[0] ? param->szCashLetterID : fld[4]);
    X9File *o = x9_new();
    o->ebcdic = o->motorola = 1;
    snprintf(t, sizeof t, "03P%-9s%-9s%-8s%-4sN%36sAUS", dest, orig, date, now, "");
    rec(o, 1, t);
    while (rc == X9_OK && getline(&line, &cap, fp) > 0) {
        if (csv_split(line, fld, 16) < 11) continue;
        int cl = atoi(fld[0]), bu = atoi(fld[1]);
        if (cl != lastcl || bu != lastbu) {
            if (lastbu >= 0) x9_add_blank(o, 70);
            if (cl != lastcl && lastcl >= 0) x9_add_blank(o, 90);
            if (cl != lastcl) {
                snprintf(t, sizeof t, "01%-9s%-9s%-8s%-8s%-4sIG%-8s", dest, orig, date, date, now, clid);
                rec(o, 10, t);
            }
            nbu++;
            snprintf(t, sizeof t, "01%-9s%-9s%-8s%-8s%010d%04d01", dest, orig, date, date, nbu, nbu);
            rec(o, 20, t);
            lastcl = cl; lastbu = bu;
        }
        char s[24];
        if (seq >= 0) snprintf(s, sizeof s, "%015lld", seq++); else snprintf(s, sizeof s, "%-15s", fld[8]);
        X9Rec *r = x9_add_blank(o, 25);
        x9_put(r, 3, 15, fld[3]); x9_put(r, 18, 1, fld[4]); x9_put(r, 19, 9, fld[5]); x9_put(r, 28, 20, fld[6]);
        x9_putnum(r, 48, 10, atoll(fld[7])); x9_put(r, 58, 15, s); x9_put(r, 73, 8, "GY1Y00 B");
        for (int side = 0; side < 2; side++) {
            long n;
            unsigned char *img = get_image(fld[9 + side], fileName, &n);
            if (!img) { rc = X9_IMAGELOAD; break; }
            if (n) {
                snprintf(t, sizeof t, "1%-9s%-8s0000%07ld%d000", orig, date, n, side);
                rec(o, 50, t);
                unsigned char *d = malloc(117 + n);
                snprintf((char *)d, 118, "52%-9.9s%-8.8s01%-15.15s%48s0%016d000000000%07ld", orig, date, s, "", 0, n);
                memcpy(d + 117, img, n);
                x9_add(o, d, 117 + n);
                free(d);
            }
            free(img);
        }
    }
    free(line);
    fclose(fp);
    if (lastbu >= 0) { x9_add_blank(o, 70); x9_add_blank(o, 90); }
    x9_add_blank(o, 99);
    x9_index(o);
    x9_balance(o);
    char out[X9_MAXPATH * 2];
    x9_outname(param, fileName, ".937", out, sizeof out);
    if (rc == X9_OK) rc = x9_write_conv(o, out, conversions, 1);
    x9_free(o);
    return rc;
}

int ax9ReadNsfSitWrite937(const char *inputFileName, X9Parameters *param, X9Conversions *conversions)
{
    return items_read(inputFileName, param, conversions);
}

int ax9ReadMalWrite937(const char *fileName, X9Parameters *param) { return items_read(fileName, param, NULL); }

/* ---- SOP listing ---- */
int ax9Read937WriteSOP(const char *fileName, X9Parameters *param)
{
    int rc;
    char out[X9_MAXPATH * 2];
    X9File *f = x9_read(fileName, &rc);
    if (!f) return rc;
    x9_outname(param, fileName, ".sop", out, sizeof out);
    FILE *fp = x9_fopen(out, "w");
    if (!fp) { x9_free(f); return X9_IOERROR; }
    fprintf(fp, "SOP listing of %s\n", x9_basename(fileName));
    long long total = 0, cltotal = 0, butotal = 0;
    for (int i = 0; i < f->nitem; i++) {
        const X9Item *it = &f->item[i];
        char route[32], onus[32], aux[32], amount[32], account[32], serial[32];
        x9_micr(f, i, route, onus, aux, amount);
        x9_split_onus(onus, aux, account, serial);
        long long a = x9_item_amount(f, i);
        fprintf(fp, "%4d %4d %6d  %-9s %-20s %-10s %14.2f\n", it->cl, it->bu, it->it, route, account, serial, a / 100.0);
        butotal += a; cltotal += a; total += a;
        if (i + 1 == f->nitem || f->item[i + 1].bu != it->bu || f->item[i + 1].cl != it->cl) {
            fprintf(fp, "Bundle %d,%d total %.2f\n", it->cl, it->bu, butotal / 100.0);
            butotal = 0;
        }
        if (i + 1 == f->nitem || f->item[i + 1].cl != it->cl) {
            fprintf(fp, "Cash letter %d total %.2f\n", it->cl, cltotal / 100.0);
            cltotal = 0;
        }
    }
    fprintf(fp, "File: %d items, total %.2f\n", f->nitem, total / 100.0);
    x9_free(f);
    return fclose(fp) == 0 ? X9_OK : X9_IOERROR;
}

/* ---- X9.180 XML ---- */
static void xml_text(FILE *fp, const char *s)
{
    for (; *s; s++)
        if (*s == '<') fputs("&lt;", fp); else if (*s == '>') fputs("&gt;", fp); else if (*s == '&') fputs("&amp;", fp);
        else if ((unsigned char)*s >= 0x20 && (unsigned char)*s < 0x7F) fputc(*s, fp);
}

/* With nonABAtoCredit, a forward item whose payor routing fails the ABA check digit is marked
 * credit="yes". */
int ax9Read937Write180(const char *fileName, X9Parameters *param)
{
    int rc;
    char out[X9_MAXPATH * 2], v[X9_MAXDATA];
    X9File *f = x9_read(fileName, &rc);
    if (!f) return rc;
    x9_outname(param, fileName, ".xml", out, sizeof out);
    FILE *fp = x9_fopen(out, "w");
    if (!fp) { x9_free(f); return X9_IOERROR; }
    fprintf(fp, "<?xml version=\"1.0\" encoding=\"us-ascii\"?>\n<X9File standard=\"X9.180\" source=\"");
    xml_text(fp, x9_basename(fileName));
    fputs("\">\n", fp);
    for (int i = 0; i < f->nrec; i++) {
        const X9Rec *r = &f->rec[i];
        int pos, len, fl;
        char kind;
        x9_get(r, 19, 9, v);
        fprintf(fp, " <Record type=\"%02d\"%s>\n", r->type, param->bNonABAtoCredit && r->type == 25 && !x9_aba(v) ? " credit=\"yes\"" : "");
        for (fl = 2; (r->type != 52 || fl <= 15) && x9_field(r, fl, &pos, &len, &kind) == 0; fl++) {
            if (r->type == 52 && fl == 14) continue;
            const X9FieldDef *d = x9_fielddef(r->type == 32 ? 26 : r->type == 35 ? 28 : r->type, fl);
            x9_get(r, pos, len < X9_MAXDATA ? len : X9_MAXDATA - 1, v);
            x9_trim(v);
            fprintf(fp, "  <Field n=\"%d\" name=\"%s\">", fl, d ? d->name : r->type == 52 ? "Image Reference Key" : "Data");
            xml_text(fp, v);
            fputs("</Field>\n", fp);
        }
        unsigned char *img; long n;
        if (x9_image(r, &img, &n) == 0) { fputs("  <ImageData encoding=\"hex\">", fp); x9_hex(fp, img, n); fputs("</ImageData>\n", fp); }
        fputs(" </Record>\n", fp);
    }
    fputs("</X9File>\n", fp);
    x9_free(f);
    return fclose(fp) == 0 ? X9_OK : X9_IOERROR;
}
