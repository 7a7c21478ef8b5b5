/* x9returns.c: stand-in X9 engine entries that write return files, and turn returns back
 * into forward items (see x9util.h). The chosen items keep their cash letters and bundles; the
 * headers go back to the sender: destination = the source's origin (01) or ECE institution
 * (10, 20), origin/ECE institution = the creator routing, dates = the creator date (each when
 * given), collection type 03 (return) or 01 (forward). A return item is a 31 record made from the
 * 25 (its return reason: szData's first character, else U, unusable image), its 26/27/28
 * addenda become 32/34/35 (same layouts) and its auxiliary on-us goes into a 33; to-forward does
 * the reverse. Sequence numbers run from arSequence when given, else stay. */
#include <stdlib.h>
#include <string.h>
#include "x9util.h"

enum { R_LIST, R_ITEM, R_ALL, R_FIND };

static void copy_field(X9Rec *to, int tpos, const X9Rec *from, int fpos, int len)
{
    char v[32];
    x9_get(from, fpos, len, v);
    x9_put(to, tpos, len, v);
}

static void header(X9Rec *r, const X9Parameters *p, int forward)
{
    int at = r->type == 1 ? 6 : 5;
    char v[16];
    x9_get(r, at + 9, 9, v);
    x9_put(r, at, 9, v);
    if (p->szCreatorRouting[0]) x9_put(r, at + 9, 9, p->szCreatorRouting);
    if (r->type != 1) x9_put(r, 3, 2, forward ? "01" : "03");
    for (int k = 0; p->szCreatorDate[0] && k < (r->type == 1 ? 1 : 2); k++) x9_put(r, r->type == 1 ? 24 : 23 + 8 * k, 8, p->szCreatorDate);
}

static int returns(const char *fileName, X9Parameters *p, X9Conversions *conv, int how, int forward)
{
    int rc, n = 0;
    char out[X9_MAXPATH * 2], seq[24], aux[24];
    if ((how == R_LIST || how == R_FIND) && !p->szAuxFileName[0]) return X9_NOINPUT;
    X9File *f = x9_read(fileName, &rc);
    if (!f) return rc;
    char *keep = calloc(f->nitem + 1, 1);
    int at = how == R_ITEM ? x9_item_index(f, p->nCashLetter, p->nBundle, p->nItem) : -1;
    if (how == R_ITEM && at >= 0) keep[at] = 1;
    if (how == R_FIND) n = x9_find(f, p->szAuxFileName, p->nRecord, p->nField, p->nOccurrence, keep);
    if (how == R_LIST || how == R_ALL) n = x9_pick_keep(f, how == R_ALL && !p->szAuxFileName[0] ? "" : p->szAuxFileName, keep);
    if (n < 0) { free(keep); x9_free(f); return X9_IOERROR; }
    n = 0;
    for (int i = 0; i < f->nitem; i++) n += keep[i] = keep[i] && f->rec[f->item[i].rec0].type == (forward ? 31 : 25);
    if (!n) { free(keep); x9_free(f); return X9_NOTFOUND; }
    X9File *o = x9_subset(f, keep), *w = x9_new();
    free(keep);
    w->ebcdic = o->ebcdic; w->motorola = o->motorola;
    char reason = p->nDataLength > 0 && p->szData[0] ? p->szData[0] : 'U';
    long long next = x9_sequence(p);
    const X9Rec *bundle = NULL;
    int pending33 = 0, done = 0;
    for (int i = 0; i < o->nrec && rc == X9_OK; i++) {
        const X9Rec *r = &o->rec[i];
        int t = r->type;
        if (pending33 && t != 26) {
            X9Rec *a = x9_add_blank(w, 33);
            x9_put(a, 21, 15, aux);
            pending33 = 0;
        }
        if (t == 20) bundle = r;
        if (t == 1 || t == 10 || t == 20) { header(x9_add(w, r->d, r->len), p, forward); continue; }
        if (t == 25 || t == 31) {
            int adds = 0;
            for (int k = 1; k < o->item[r->item].nrec; k++) adds += o->rec[i + k].type == (forward ? 32 : 26);
            if (next >= 0) snprintf(seq, sizeof seq, "%015lld", next++); else x9_get(r, forward ? 54 : 58, 15, seq);
            X9Rec *a = x9_add_blank(w, forward ? 25 : 31);
            if (!forward) {
                copy_field(a, 3, r, 19, 9); copy_field(a, 12, r, 28, 20); copy_field(a, 32, r, 48, 10);
                x9_put(a, 42, 1, (char[]){ reason, 0 }); x9_putnum(a, 43, 2, adds); copy_field(a, 45, r, 73, 1);
                if (bundle) copy_field(a, 46, bundle, 23, 8);
                x9_put(a, 54, 15, seq); copy_field(a, 69, r, 18, 1); copy_field(a, 71, r, 80, 1);
                x9_get(r, 3, 15, aux);
                pending33 = strspn(aux, " ") < 15;
            } else {
                int r33 = x9_locate(o, o->item[r->item].cl, o->item[r->item].bu, o->item[r->item].it, 33, 1);
                if (r33 >= 0) copy_field(a, 3, &o->rec[r33], 21, 15);
                copy_field(a, 18, r, 69, 1); copy_field(a, 19, r, 3, 9); copy_field(a, 28, r, 12, 20);
                copy_field(a, 48, r, 32, 10); x9_put(a, 58, 15, seq); copy_field(a, 73, r, 45, 1);
                x9_putnum(a, 77, 2, adds); copy_field(a, 80, r, 71, 1);
            }
            if (x9_stop(p, n, ++done)) rc = X9_STOPPED;
            continue;
        }
        if (t == 33 && forward) continue;
        static const int from[6] = { 26, 27, 28, 32, 34, 35 }, to[6] = { 32, 34, 35, 26, 27, 28 };
        X9Rec *a = x9_add(w, r->d, r->len);
        for (int k = forward ? 3 : 0; k < (forward ? 6 : 3); k++)
            if (t == from[k]) { a->d[0] = (unsigned char)('0' + to[k] / 10); a->d[1] = (unsigned char)('0' + to[k] % 10); a->type = to[k]; }
    }
    x9_index(w);
    x9_balance(w);
    if (rc == X9_OK) rc = x9_save(w, p, fileName, forward ? "_FORWARD.937" : "_RETURN.937", conv, out, sizeof out);
    if (how == R_ITEM) snprintf(p->szAuxFileName, X9_MAXPATH, "%.303s", out);
    x9_data_clear(p);
    x9_data(p, "%d items written to %s\n", n, out);
    x9_free(w); x9_free(o); x9_free(f);
    return rc;
}

int ax9ReturnList(const char *fileName, X9Parameters *param, X9Conversions *conversions) { return returns(fileName, param, conversions, R_LIST, 0); }
int ax9ReturnItem(const char *fileName, X9Parameters *param, X9Conversions *conversions) { return returns(fileName, param, conversions, R_ITEM, 0); }
int ax9ReturnFindList(const char *fileName, X9Parameters *param, X9Conversions *conversions) { return returns(fileName, param, conversions, R_FIND, 0); }
/* All: the items of the pick list named in szAuxFileName, or every item when none is named. */
int ax9Return(const char *fileName, X9Parameters *param, X9Conversions *conversions) { return returns(fileName, param, conversions, R_ALL, 0); }
int ax9ReturnToForwardList(const char *fileName, X9Parameters *param, X9Conversions *conversions) { return returns(fileName, param, conversions, R_LIST, 1); }
int ax9ReturnToForwardItem(const char *fileName, X9Parameters *param, X9Conversions *conversions) { return returns(fileName, param, conversions, R_ITEM, 1); }
int ax9ReturnToForwardFindList(const char *fileName, X9Parameters *param, X9Conversions *conversions) { return returns(fileName, param, conversions, R_FIND, 1); }
int ax9ReturnToForward(const char *fileName, X9Parameters *param, X9Conversions *conversions) { return returns(fileName, param, conversions, R_ALL, 1); }
