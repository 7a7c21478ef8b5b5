/* x9lists.c: stand-in X9 engine entries that copy, delete, select, insert and find items
 * (see x9util.h). The item forms (…Item) take the item's address; the C# library hands them an
 * empty szAuxFileName, into which the name of the file written is put. Copy and select write the
 * same thing, the chosen items with their headers and recomputed controls (select may write CSV). */
#include <stdlib.h>
#include <string.h>
#include "x9util.h"

/* Items kept: the addressed one (list NULL), or those of the pick list in szAuxFileName; del
 * turns the choice round. Writes X9.37 or (csv) CSV. */
static int choose(const char *fileName, X9Parameters *param, int list, int del, int csv, const char *suffix)
{
    int rc;
    char out[X9_MAXPATH * 2];
    if (list && !param->szAuxFileName[0]) return X9_NOINPUT;
    X9File *f = x9_read(fileName, &rc);
    if (!f) return rc;
    char *keep = calloc(f->nitem + 1, 1);
    int n = 0;
    if (list) n = x9_pick_keep(f, param->szAuxFileName, keep);
    else {
        int i = x9_item_index(f, param->nCashLetter, param->nBundle, param->nItem);
        if (i >= 0) keep[i] = 1, n = 1;
    }
    if (n < 0 || (!list && n == 0)) { free(keep); x9_free(f); return n < 0 ? X9_IOERROR : X9_NOTFOUND; }
    if (del) for (int i = 0; i < f->nitem; i++) keep[i] = !keep[i];
    X9File *o = x9_subset(f, keep);
    x9_outname(param, fileName, suffix, out, sizeof out);
    rc = csv ? x9_csv_write(o, out, 0) : x9_write(o, out, f->ebcdic, f->motorola);
    if (!list) snprintf(param->szAuxFileName, X9_MAXPATH, "%.303s", out);
    x9_data_clear(param);
    x9_data(param, "%d of %d items written to %s\n", o->nitem, f->nitem, out);
    x9_free(o); x9_free(f); free(keep);
    return rc;
}

int ax9CopyItem(const char *fileName, X9Parameters *param) { return choose(fileName, param, 0, 0, 0, "_COPY.937"); }
int ax9DeleteItem(const char *fileName, X9Parameters *param) { return choose(fileName, param, 0, 1, 0, "_DELETE.937"); }
int ax9SelectList937(const char *fileName, X9Parameters *param) { return choose(fileName, param, 1, 0, 0, "_SELECT.937"); }
int ax9SelectItem937(const char *fileName, X9Parameters *param) { return choose(fileName, param, 0, 0, 0, "_SELECT.937"); }
int ax9SelectListCsv(const char *fileName, X9Parameters *param) { return choose(fileName, param, 1, 0, 1, "_SELECT.csv"); }
int ax9SelectItemCsv(const char *fileName, X9Parameters *param) { return choose(fileName, param, 0, 0, 1, "_SELECT.csv"); }

/* The items of the auxiliary file (X9.37 or CSV) inserted after or before the addressed item. */
static int insert(const char *fileName, X9Parameters *param, int after, int csv)
{
    int rc;
    char out[X9_MAXPATH * 2];
    if (!param->szAuxFileName[0]) return X9_NOINPUT;
    X9File *f = x9_read(fileName, &rc), *a = NULL;
    if (!f) return rc;
    a = csv ? x9_csv_read(param->szAuxFileName, &rc) : x9_read(param->szAuxFileName, &rc);
    int at = a ? x9_item_index(f, param->nCashLetter, param->nBundle, param->nItem) : -1;
    if (!a || at < 0) { x9_free(f); x9_free(a); return a ? X9_NOTFOUND : rc; }
    int pos = f->item[at].rec0 + (after ? f->item[at].nrec : 0);
    X9File *o = x9_new();
    o->ebcdic = f->ebcdic; o->motorola = f->motorola;
    x9_copy(o, f, 0, pos);
    for (int i = 0; i < a->nitem; i++) x9_copy_item(o, a, i);
    x9_copy(o, f, pos, f->nrec);
    x9_index(o);
    x9_balance(o);
    rc = x9_save(o, param, fileName, after ? "_APPEND.937" : "_PREPEND.937", NULL, out, sizeof out);
    x9_data_clear(param);
    x9_data(param, "%d items inserted %s item %d,%d,%d into %s\n", a->nitem, after ? "after" : "before",
            param->nCashLetter, param->nBundle, param->nItem, out);
    x9_free(o); x9_free(a); x9_free(f);
    return rc;
}

int ax9Append937(const char *fileName, X9Parameters *param) { return insert(fileName, param, 1, 0); }
int ax9Prepend937(const char *fileName, X9Parameters *param) { return insert(fileName, param, 0, 0); }
int ax9AppendCsv(const char *fileName, X9Parameters *param) { return insert(fileName, param, 1, 1); }
int ax9PrependCsv(const char *fileName, X9Parameters *param) { return insert(fileName, param, 0, 1); }

/* Pick list (szPickFileName, else <source>_FIND.txt in the working folder) of the items whose
 * record nRecord, field nField, occurrence nOccurrence (0: any) holds a value that the
 * auxiliary file lists, one a line. */
int ax9FindPick(const char *fileName, X9Parameters *param)
{
    int rc;
    char out[X9_MAXPATH * 2];
    if (!param->szAuxFileName[0]) return X9_NOINPUT;
    X9File *f = x9_read(fileName, &rc);
    if (!f) return rc;
    char *keep = calloc(f->nitem + 1, 1);
    int n = x9_find(f, param->szAuxFileName, param->nRecord, param->nField, param->nOccurrence, keep);
    x9_name(param->szPickFileName, param, fileName, "_FIND.txt", out, sizeof out);
    FILE *fp = n < 0 ? NULL : x9_fopen(out, "w");
    rc = fp ? X9_OK : X9_IOERROR;
    for (int i = 0; fp && i < f->nitem; i++)
        if (keep[i]) x9_pick_line(fp, f->item[i].cl, f->item[i].bu, f->item[i].it, "FIND value found");
    if (fp) fclose(fp);
    x9_data_clear(param);
    x9_data(param, "%d items found\n", n < 0 ? 0 : n);
    free(keep); x9_free(f);
    return rc;
}
