/* x9fields.c: stand-in X9 engine entries that read and write fields (see x9util.h): one field
 * by (cash letter, bundle, item, record type, field, occurrence), every record of a type, an
 * in-memory index (TOC), a template file and the endorsement addendum. A field written is saved
 * to szDestFileName when set, else into the file itself. */
#include <stdlib.h>
#include <string.h>
#include <time.h>
#include "x9util.h"

static int locate_field(const X9File *f, const X9Parameters *p, int *rec, int *pos, int *len, char *kind)
{
    *rec = x9_locate(f, p->nCashLetter, p->nBundle, p->nItem, p->nRecord, p->nOccurrence);
    return *rec >= 0 && x9_field(&f->rec[*rec], p->nField, pos, len, kind) == 0 ? X9_OK : X9_NOTFOUND;
}

static int get_field(const X9File *f, X9Parameters *p)
{
    int rec, pos, len;
    char kind, v[X9_MAXDATA];
    int rc = locate_field(f, p, &rec, &pos, &len, &kind);
    if (rc != X9_OK) return rc;
    x9_get(&f->rec[rec], pos, len < X9_MAXDATA ? len : X9_MAXDATA - 1, v);
    x9_data_clear(p);
    x9_data(p, "%s", v);
    return X9_OK;
}

/* The value given (nDataLength characters of szData); a number shorter than a numeric field is
 * right-justified and zero filled, other values left-justified and space filled. */
static int put_value(X9Rec *r, int field, const X9Parameters *p)
{
    int pos, len;
    char kind, v[X9_MAXDATA];
    if (x9_field(r, field, &pos, &len, &kind) != 0) return X9_NOTFOUND;
    snprintf(v, sizeof v, "%.*s", p->nDataLength > 0 ? p->nDataLength : 0, p->szData);
    int l = (int)strlen(v);
    if (l > len) return X9_BADPARAM;
    if (kind != 'A' && l && (int)strspn(v, "0123456789") == l) x9_putnum(r, pos, len, atoll(v));
    else x9_put(r, pos, len, v);
    return X9_OK;
}

static int save(X9File *f, const X9Parameters *p, const char *fileName)
{
    return x9_write(f, p->szDestFileName[0] ? p->szDestFileName : fileName, f->ebcdic, f->motorola);
}

int ax9GetField(const char *fileName, X9Parameters *param)
{
    int rc;
    X9File *f = x9_read(fileName, &rc);
    if (!f) return rc;
    rc = get_field(f, param);
    x9_free(f);
    return rc;
}

int ax9SetField(const char *fileName, X9Parameters *param)
{
    int rc, rec, pos, len;
    char kind;
    X9File *f = x9_read(fileName, &rc);
    if (!f) return rc;
    rc = locate_field(f, param, &rec, &pos, &len, &kind);
    if (rc == X9_OK) rc = put_value(&f->rec[rec], param->nField, param);
    if (rc == X9_OK) rc = save(f, param, fileName);
    x9_free(f);
    return rc;
}

int ax9SetAll(const char *fileName, X9Parameters *param)
{
    int rc, n = 0;
    X9File *f = x9_read(fileName, &rc);
    if (!f) return rc;
    for (int i = 0; i < f->nrec && rc == X9_OK; i++)
        if (f->rec[i].type == param->nRecord && (rc = put_value(&f->rec[i], param->nField, param)) == X9_OK) n++;
    if (rc == X9_OK) rc = n ? save(f, param, fileName) : X9_NOTFOUND;
    x9_free(f);
    return rc;
}

/* The handle is the file read into memory (its records and item index); the live ones are kept
 * so that a stale or foreign handle is refused. */
static X9File *tocs[64];

static int toc_slot(uintptr_t h)
{
    for (int i = 0; i < 64; i++) if (h && tocs[i] == (X9File *)h) return i;
    return -1;
}

int ax9LoadTOC(const char *fileName, X9Parameters *param, int *tocCount, uintptr_t *hTocData)
{
    int rc, slot;
    (void)param;
    for (slot = 0; slot < 64 && tocs[slot]; slot++) ;
    if (slot == 64) return X9_ERROR;
    X9File *f = x9_read(fileName, &rc);
    if (!f) return rc;
    tocs[slot] = f;
    *tocCount = f->nrec;
    *hTocData = (uintptr_t)f;
    return X9_OK;
}

int ax9GetFieldTOC(const char *fileName, X9Parameters *param, int tocCount, uintptr_t hTocData)
{
    int slot = toc_slot(hTocData);
    (void)fileName;
    if (slot < 0 || tocs[slot]->nrec != tocCount) return X9_BADPARAM;
    return get_field(tocs[slot], param);
}

int ax9UnLoadTOC(uintptr_t hTocData)
{
    int slot = toc_slot(hTocData);
    if (slot < 0) return X9_BADPARAM;
    x9_free(tocs[slot]);
    tocs[slot] = NULL;
    return X9_OK;
}

/* A file of the addressed item alone, with the destination and creator routings (when given) in
 * the 01, 10 and 20 records, and szData put into field nField of its first record of type
 * nRecord; the file set index becomes its File ID Modifier. */
int ax9TemplateEx(const char *fileName, const char *logFileName, X9Parameters *param, X9Parameters2 *param2, X9Conversions *conversions)
{
    int rc;
    char out[X9_MAXPATH * 2];
    (void)logFileName; (void)param2;
    X9File *f = x9_read(fileName, &rc);
    if (!f) return rc;
    int item = x9_item_index(f, param->nCashLetter, param->nBundle, param->nItem);
    if (item < 0) { x9_free(f); return X9_NOTFOUND; }
    char *keep = calloc(f->nitem, 1);
    keep[item] = 1;
    X9File *o = x9_subset(f, keep);
    free(keep);
    for (int i = 0; i < o->nrec; i++) {
        X9Rec *r = &o->rec[i];
        int at = r->type == 1 ? 6 : r->type == 10 || r->type == 20 ? 5 : 0;
        if (at && param->szDestinationRouting[0]) x9_put(r, at, 9, param->szDestinationRouting);
        if (at && param->szCreatorRouting[0]) x9_put(r, at + 9, 9, param->szCreatorRouting);
    }
    int rec = x9_locate(o, 1, 1, 1, param->nRecord, 1);
    rc = rec < 0 ? X9_NOTFOUND : put_value(&o->rec[rec], param->nField, param);
    x9_fileset(o, param->nFileSet);
    x9_balance(o);
    if (rc == X9_OK) rc = x9_save(o, param, fileName, "_TEMPLATE.937", conversions, out, sizeof out);
    x9_free(o); x9_free(f);
    return rc;
}

/* Each forward item gets a BOFD endorsement addendum (26) after its own: bank routing, the
 * depositor date (else today), the item's sequence number, depositor account and depositor name
 * as payee. The bank name is text to draw on the image, an image engine's work, not done here. */
int ax9Read937EndorseEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2, X9EndorseParameters *endorse, X9Conversions *conversions)
{
    int rc, n = 0, r25 = -1;
    char out[X9_MAXPATH * 2], date[16], seq[16];
    time_t t = time(NULL);
    strftime(date, sizeof date, "%Y%m%d", localtime(&t));
    if (param2->szDepositorDate[0]) snprintf(date, sizeof date, "%.8s", param2->szDepositorDate);
    X9File *f = x9_read(fileName, &rc);
    if (!f) return rc;
    X9File *o = x9_new();
    o->ebcdic = f->ebcdic; o->motorola = f->motorola;
    for (int i = 0; i < f->nrec; i++) {
        const X9Rec *r = &f->rec[i];
        x9_add(o, r->d, r->len);
        if (r->type == 25) r25 = o->nrec - 1;
        int last = i + 1 == f->nrec || f->rec[i + 1].type != 26 || f->rec[i + 1].item != r->item;
        if (r->item < 0 || f->rec[f->item[r->item].rec0].type != 25 || (r->type != 25 && r->type != 26) || !last) continue;
        long long count = x9_num(&o->rec[r25], 77, 2);
        X9Rec *a = x9_add_blank(o, 26);
        x9_putnum(a, 3, 1, count < 0 ? 1 : count % 9 + 1);
        x9_put(a, 4, 9, endorse->szBankRouting);
        x9_put(a, 13, 8, date);
        x9_get(&o->rec[r25], 58, 15, seq);
        x9_put(a, 21, 15, seq);
        x9_put(a, 36, 18, endorse->szDepositorAccountNumber);
        x9_put(a, 59, 15, endorse->szDepositorName);
        x9_put(a, 74, 1, "Y");
        x9_putnum(&o->rec[r25], 77, 2, count < 0 ? 1 : count + 1);
        n++;
    }
    x9_index(o);
    x9_balance(o);
    rc = x9_save(o, param, fileName, "_ENDORSED.937", conversions, out, sizeof out);
    x9_data_clear(param);
    x9_data(param, "%d items endorsed into %s; the endorsement is not drawn on the images (an image engine's work)\n", n, out);
    x9_free(o); x9_free(f);
    return rc;
}
