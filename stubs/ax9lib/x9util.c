/* x9util.c: helpers shared by the entry points of the stand-in X9 engine (see x9util.h). */
#include <stdlib.h>
#include <string.h>
#include <ctype.h>
#include "x9util.h"

void x9_name(const char *explicit_, const X9Parameters *p, const char *src, const char *suffix, char *out, int size)
{
    if (explicit_ && *explicit_) { x9_path(out, size, explicit_); return; }
    X9Parameters q;
    memset(&q, 0, sizeof q);
    if (p) memcpy(q.szWorkingDir, p->szWorkingDir, sizeof q.szWorkingDir);
    x9_outname(&q, src, suffix, out, size);
}

int x9_write_conv(X9File *f, const char *path, const X9Conversions *c, int convertImages)
{
    int eb = c && (c->convertToChar == 1 || c->convertToChar == 2) ? c->convertToChar == 1 : f->ebcdic;
    int mo = c && (c->convertToByte == 1 || c->convertToByte == 2) ? c->convertToByte == 2 : f->motorola;
    if (convertImages && c && (c->convertTiffToByte == 1 || c->convertTiffToByte == 2))
        for (int i = 0; i < f->nrec; i++) {
            unsigned char *img; long n; X9Tiff t;
            if (x9_image(&f->rec[i], &img, &n) == 0 && x9_tiff_read(img, n, &t) == 0 && t.motorola != (c->convertTiffToByte == 2))
                x9_tiff_swap(img, n);
        }
    return x9_write(f, path, eb, mo);
}

int x9_save(X9File *f, const X9Parameters *p, const char *src, const char *suffix, const X9Conversions *c, char *out, int size)
{
    x9_outname(p, src, suffix, out, size);
    return x9_write_conv(f, out, c, p->bConvertImages);
}

int x9_locate(const X9File *f, int cl, int bu, int it, int type, int occ)
{
    if (occ < 1) occ = 1;
    if (type == 1 || type == 99) {
        for (int i = 0; i < f->nrec; i++) if (f->rec[i].type == type && --occ == 0) return i;
        return -1;
    }
    if (cl < 1 || cl > f->ncl) return -1;
    const X9CashLetter *c = &f->cl[cl - 1];
    if (type == 10 || type == 90) return occ == 1 ? (type == 10 ? c->hdr : c->ctl) : -1;
    if (bu < 1 || bu > c->nbundles) return -1;
    int b = c->bundle0 + bu - 1;
    if (type == 20 || type == 70) return occ == 1 ? (type == 20 ? f->bundle[b].hdr : f->bundle[b].ctl) : -1;
    if (it == 0) {
        for (int i = 0; i < f->nrec; i++)
            if (f->rec[i].bundle == b && f->rec[i].item < 0 && f->rec[i].type == type && --occ == 0) return i;
        return -1;
    }
    int item = x9_item_index(f, cl, bu, it);
    if (item < 0) return -1;
    for (int k = 0; k < f->item[item].nrec; k++)
        if (f->rec[f->item[item].rec0 + k].type == type && --occ == 0) return f->item[item].rec0 + k;
    return -1;
}

/* Return Addendum B (33), whose layout the core's table doesn't hold. */
static const X9FieldDef addendum33[] = {
    {33,1,1,2,'N',"Record Type"}, {33,2,3,18,'A',"Payor Bank Name"}, {33,3,21,15,'A',"Auxiliary On-Us"},
    {33,4,36,15,'A',"Payor Bank Item Sequence Number"}, {33,5,51,8,'n',"Payor Bank Business Date"},
    {33,6,59,22,'A',"Payor Account Name"},
};

int x9_field(const X9Rec *r, int field, int *pos, int *len, char *kind)
{
    int type = r->type == 32 ? 26 : r->type == 35 ? 28 : r->type;
    const X9FieldDef *d = type == 33 ? (field >= 1 && field <= 6 ? &addendum33[field - 1] : NULL) : x9_fielddef(type, field);
    *kind = 'A';
    if (d) { *pos = d->pos; *len = d->len; *kind = d->kind; return 0; }
    if (type == 52 && (field == 15 || field == 16 || field == 18)) {
        long long k = x9_num(r, 102, 4), s = k < 0 ? -1 : x9_num(r, 106 + (int)k, 5);
        if (k < 0 || (field == 18 && s < 0)) return -1;
        *kind = field == 15 ? 'A' : 'N';
        *pos = field == 15 ? 106 : field == 16 ? 106 + (int)k : 111 + (int)(k + s);
        *len = field == 15 ? (int)k : field == 16 ? 5 : 7;
        return 0;
    }
    if (!x9_fielddef(type, 1) && type != 33 && field == 2 && r->len > 2) { *pos = 3; *len = (int)r->len - 2; return 0; }
    return -1;
}

void x9_trim(char *s)
{
    size_t l = strlen(s);
    while (l && (s[l - 1] == ' ' || s[l - 1] == '\r' || s[l - 1] == '\n')) s[--l] = 0;
}

void x9_copy(X9File *o, const X9File *f, int a, int b)
{
    for (int i = a; i < b; i++) x9_add(o, f->rec[i].d, f->rec[i].len);
}

void x9_copy_item(X9File *o, const X9File *f, int item)
{
    x9_copy(o, f, f->item[item].rec0, f->item[item].rec0 + f->item[item].nrec);
}

X9Rec *x9_copy_or_blank(X9File *o, const X9File *f, int i, int type)
{
    return i >= 0 ? x9_add(o, f->rec[i].d, f->rec[i].len) : x9_add_blank(o, type);
}

X9File *x9_begin(const X9File *f)
{
    X9File *o = x9_new();
    o->ebcdic = f->ebcdic; o->motorola = f->motorola;
    x9_copy_or_blank(o, f, f->hdr, 1);
    return o;
}

void x9_cl(X9File *o, const X9File *f, int c, int end)
{
    x9_copy_or_blank(o, f, c < 0 ? -1 : end ? f->cl[c].ctl : f->cl[c].hdr, end ? 90 : 10);
    for (int i = 0; c >= 0 && !end && i < f->nrec; i++)
        if (f->rec[i].cl == c && f->rec[i].bundle < 0 && f->rec[i].type != 10 && f->rec[i].type != 90) x9_copy(o, f, i, i + 1);
}

void x9_bundle(X9File *o, const X9File *f, int b, const int *items, int n)
{
    x9_copy_or_blank(o, f, b >= 0 ? f->bundle[b].hdr : -1, 20);
    for (int i = 0; b >= 0 && i < f->nrec; i++)
        if (f->rec[i].bundle == b && f->rec[i].item < 0 && f->rec[i].type != 20 && f->rec[i].type != 70) x9_copy(o, f, i, i + 1);
    for (int k = 0; k < n; k++) x9_copy_item(o, f, items[k]);
    x9_copy_or_blank(o, f, b >= 0 ? f->bundle[b].ctl : -1, 70);
}

void x9_end(X9File *o, const X9File *f)
{
    x9_copy_or_blank(o, f, f->ctl, 99);
    x9_index(o);
    x9_balance(o);
}

void x9_item_field(const X9File *f, int item, int type, int pos, int len, char *out)
{
    const X9Item *it = &f->item[item];
    out[0] = 0;
    for (int k = 0; k < it->nrec; k++)
        if (f->rec[it->rec0 + k].type == type) { x9_get(&f->rec[it->rec0 + k], pos, len, out); break; }
    x9_trim(out);
}

void x9_micr(const X9File *f, int item, char *route, char *onus, char *aux, char *amount)
{
    int ret = f->rec[f->item[item].rec0].type == 31;
    x9_item_field(f, item, ret ? 31 : 25, ret ? 3 : 19, 9, route);
    x9_item_field(f, item, ret ? 31 : 25, ret ? 12 : 28, 20, onus);
    x9_item_field(f, item, ret ? 33 : 25, ret ? 21 : 3, 15, aux);
    x9_item_field(f, item, ret ? 31 : 25, ret ? 32 : 48, 10, amount);
}

/* The account is the longest of the on-us field's parts between on-us symbols ('/'); the serial
 * is the auxiliary on-us when there is one, else the last other part. */
void x9_split_onus(const char *onus, const char *aux, char *account, char *serial)
{
    char parts[8][32];
    int n = 0, best = -1;
    for (const char *s = onus; *s && n < 8; ) {
        int l = 0;
        while (*s && *s != '/') { if (*s != ' ' && l < 31) parts[n][l++] = *s; s++; }
        parts[n][l] = 0;
        if (l) { if (best < 0 || l > (int)strlen(parts[best])) best = n; n++; }
        if (*s == '/') s++;
    }
    strcpy(account, best >= 0 ? parts[best] : "");
    serial[0] = 0;
    for (const char *a = aux; *a; a++) if (*a != ' ' && strlen(serial) < 31) strncat(serial, a, 1);
    for (int i = n - 1; i >= 0 && !serial[0]; i--) if (i != best) strcpy(serial, parts[i]);
}

int x9_aba(const char *r)
{
    static const int w[9] = { 3, 7, 1, 3, 7, 1, 3, 7, 1 };
    int sum = 0;
    for (int i = 0; i < 9; i++) { if (!isdigit((unsigned char)r[i])) return 0; sum += w[i] * (r[i] - '0'); }
    return r[9] == 0 && sum % 10 == 0;
}

long long x9_sequence(const X9Parameters *p)
{
    long long v = 0;
    int n = 0;
    for (; n < X9_MAXSEQUENCE && p->arSequence[n]; n++) {
        if (!isdigit(p->arSequence[n])) return -1;
        v = v * 10 + (p->arSequence[n] - '0');
    }
    return n ? v : -1;
}

/* Field values compare as text with spaces trimmed, or as numbers when both are digits. */
static int same(const char *a, const char *b)
{
    while (*a == ' ') a++;
    while (*b == ' ') b++;
    size_t la = strlen(a), lb = strlen(b);
    while (la && a[la - 1] == ' ') la--;
    while (lb && b[lb - 1] == ' ') lb--;
    if (la && lb && strspn(a, "0123456789") >= la && strspn(b, "0123456789") >= lb && la < 19 && lb < 19)
        return strtoll(a, NULL, 10) == strtoll(b, NULL, 10);
    return la == lb && strncmp(a, b, la) == 0;
}

int x9_find(const X9File *f, const char *valuesFile, int record, int field, int occ, char *keep)
{
    FILE *fp = x9_fopen(valuesFile, "r");
    if (!fp) return -1;
    char (*values)[256] = NULL, line[256];
    int nv = 0, count = 0;
    while (fgets(line, sizeof line, fp)) {
        x9_trim(line);
        if (!line[0]) continue;
        values = realloc(values, (nv + 1) * sizeof *values);
        strcpy(values[nv++], line);
    }
    fclose(fp);
    for (int i = 0; i < f->nitem; i++) {
        const X9Item *it = &f->item[i];
        keep[i] = 0;
        for (int o = occ > 0 ? occ : 1; !keep[i]; o++) {
            int r = x9_locate(f, it->cl, it->bu, it->it, record, o), pos, len;
            char kind, v[256];
            if (r < 0 || x9_field(&f->rec[r], field, &pos, &len, &kind) != 0) break;
            x9_get(&f->rec[r], pos, len < 255 ? len : 255, v);
            for (int k = 0; k < nv && !keep[i]; k++) keep[i] = (char)same(v, values[k]);
            if (occ > 0 || record == 1 || record == 99 || record == 10 || record == 90 || record == 20 || record == 70) break;
        }
        count += keep[i];
    }
    free(values);
    return count;
}

int x9_pick_keep(const X9File *f, const char *path, char *keep)
{
    X9Addr *list;
    int n = path && *path ? x9_pick_read(path, &list) : 0, count = 0;
    if (n < 0) return -1;
    for (int i = 0; i < f->nitem; i++) {
        keep[i] = (char)(!(path && *path) || x9_pick_has(list, n, f->item[i].cl, f->item[i].bu, f->item[i].it));
        count += keep[i];
    }
    if (path && *path) free(list);
    return count;
}

int x9_stop(X9Parameters *p, int total, int cur) { return x9_progress(p, total, cur, "Processing items"); }

void x9_fileset(X9File *f, int index)
{
    if (f->hdr >= 0 && index >= 1 && index <= 36) x9_put(&f->rec[f->hdr], 73, 1, (char[]){ "ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789"[index - 1], 0 });
}

void x9_hex(FILE *fp, const unsigned char *d, long n)
{
    for (long i = 0; i < n; i++) fprintf(fp, "%02X", d[i]);
}

unsigned char *x9_unhex(const char *s, long *len)
{
    long n = (long)strlen(s) / 2;
    unsigned char *d = malloc(n + 1);
    for (long i = 0; i < n; i++) {
        unsigned v;
        if (sscanf(s + 2 * i, "%2x", &v) != 1) { free(d); return NULL; }
        d[i] = (unsigned char)v;
    }
    *len = n;
    return d;
}

void x9_renumber(X9File *f)
{
    for (int c = 0; c < f->ncl; c++)
        for (int k = 0; k < f->cl[c].nbundles; k++) {
            int h = f->bundle[f->cl[c].bundle0 + k].hdr;
            if (h >= 0 && x9_num(&f->rec[h], 49, 4) >= 0) x9_putnum(&f->rec[h], 49, 4, k + 1);
        }
}
