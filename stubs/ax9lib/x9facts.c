/* x9facts.c: stand-in X9 engine entries that tell facts about a file: counts, type,
 * balance, exchange and print readiness (see x9util.h). */
#include <stdlib.h>
#include <string.h>
#include "x9util.h"

int ax9ItemsInFile(X9Parameters *param, const char *fileName, int *items, int *cashLetters, int *records, int64_t *amount)
{
    int rc;
    X9File *f = x9_read(fileName, &rc);
    (void)param;
    if (!f) return rc;
    *items = f->nitem; *cashLetters = f->ncl; *records = f->nrec; *amount = 0;
    for (int i = 0; i < f->nitem; i++) *amount += x9_item_amount(f, i);
    x9_free(f);
    return X9_OK;
}

/* Code page and length byte order as read; the TIFF byte order of the first image (Unknown when
 * there is none); record 61 format: 0 when the file has no 61 record, else 1 (the one layout the
 * stand-in knows). */
int ax9TypeTest(const char *fileName, X9Parameters *param, X9Conversions *conversions)
{
    int rc;
    X9File *f = x9_read(fileName, &rc);
    if (!f) return rc;
    conversions->convertToChar = f->ebcdic ? 1 : 2;
    conversions->convertToByte = f->motorola ? 2 : 1;
    conversions->convertTiffToByte = 0;
    param->nVersion61Sour = 0;
    for (int i = 0; i < f->nrec; i++) {
        unsigned char *img; long n; X9Tiff t;
        if (!conversions->convertTiffToByte && x9_image(&f->rec[i], &img, &n) == 0 && x9_tiff_read(img, n, &t) == 0)
            conversions->convertTiffToByte = t.motorola ? 2 : 1;
        if (f->rec[i].type == 61) param->nVersion61Sour = 1;
    }
    x9_free(f);
    return X9_OK;
}

int ax9TestBalanceFileEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2)
{
    int rc;
    char msg[X9_MAXDATA];
    X9File *f = x9_read(fileName, &rc);
    (void)param2;
    if (!f) return rc;
    int diffs = x9_check_balance(f, msg, sizeof msg);
    x9_data_clear(param);
    x9_data(param, diffs ? "%s" : "The file balances\n", msg);
    x9_free(f);
    return diffs ? X9_NOTBALANCED : X9_OK;
}

int ax9BalanceFileEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2)
{
    int rc;
    char out[X9_MAXPATH * 2];
    X9File *f = x9_read(fileName, &rc);
    (void)param2;
    if (!f) return rc;
    x9_balance(f);
    rc = x9_save(f, param, fileName, "_BALANCED.937", NULL, out, sizeof out);
    x9_free(f);
    return rc;
}

/* The qualifier (x9jobs.c) with the thresholds of X9Lib.TestDebug and X9qLib's defaults, running
 * every test the stand-in does from records and TIFF tags. */
int ax9ExchangeReady3(const char *inputFileName, X9Parameters *param, X9Parameters2 *param2)
{
    X9ExchangeParameters x;
    memset(&x, 0, sizeof x);
    x.dblMinWidth = 4.2; x.dblMinHeight = 2.28; x.dblMaxWidth = 9.4; x.dblMaxHeight = 4.52;
    x.dblFrontBackDiffMaxWidth = 0.5; x.dblFrontBackDiffMaxHeight = 0.6;
    x.nFrontCompressedMinSize = 414; x.nFrontCompressedMaxSize = 130000;
    x.nBackCompressedMinSize = 414; x.nBackCompressedMaxSize = 100000;
    x.nUsageMask = 0x1 | 0x2 | 0x4 | 0x8 | 0x10 | 0x20 | 0x40 | 0x80 | 0x100 | 0x200 | 0x400 | 0x800 | 0x1000 | 0x4000
                 | 0x8000 | 0x10000 | 0x20000 | 0x40000 | 0x80000 | 0x100000 | 0x200000 | 0x4000000;
    return ax9ExchangeReady4(inputFileName, param, param2, &x);
}

/* Print readiness: each item needs a front and a back view (50 records with view side 0 and 1)
 * whose 52 record holds a TIFF image, and the file must balance. Failing items go to the pick
 * list when one is named; the report is in szData. */
int ax9PrintReadyEx(const char *inputFileName, X9Parameters *param, X9Parameters2 *param2)
{
    int rc, bad = 0;
    X9File *f = x9_read(inputFileName, &rc);
    (void)param2;
    if (!f) return rc;
    FILE *pick = param->szPickFileName[0] ? x9_fopen(param->szPickFileName, "w") : NULL;
    x9_data_clear(param);
    for (int i = 0; i < f->nitem && rc == X9_OK; i++) {
        const X9Item *it = &f->item[i];
        int side = -1, ok[2] = { 0, 0 };
        for (int k = 0; k < it->nrec; k++) {
            const X9Rec *r = &f->rec[it->rec0 + k];
            unsigned char *img; long n; X9Tiff t;
            if (r->type == 50) side = r->len >= 32 ? r->d[31] - '0' : -1;
            else if (r->type == 52 && (side == 0 || side == 1) && x9_image(r, &img, &n) == 0 && n > 0 && x9_tiff_read(img, n, &t) == 0)
                ok[side] = 1;
        }
        if (!ok[0] || !ok[1]) {
            char what[64];
            snprintf(what, sizeof what, "PRINTREADY %s%s%s image missing or not TIFF", ok[0] ? "" : "front", ok[0] || ok[1] ? "" : " and ", ok[1] ? "" : "back");
            if (pick) x9_pick_line(pick, it->cl, it->bu, it->it, what);
            if (bad++ < 20) x9_data(param, "Item %d,%d,%d: %s\n", it->cl, it->bu, it->it, what + 11);
        }
        if (x9_stop(param, f->nitem, i + 1)) rc = X9_STOPPED;
    }
    if (pick) fclose(pick);
    char msg[1024];
    int diffs = x9_check_balance(f, msg, sizeof msg);
    x9_data(param, "%d of %d items not print ready\n%s", bad, f->nitem, diffs ? msg : "");
    x9_free(f);
    return rc != X9_OK ? rc : bad ? X9_IMAGEMISSING : diffs ? X9_NOTBALANCED : X9_OK;
}

/* X9CorrectType has only its default, the correction the list of ax9NotCorrectablePickList is made for. */
int ax9NotCorrectablePickListEx(const char *fileName, X9Parameters *param, int correctType)
{
    (void)correctType;
    return ax9NotCorrectablePickList(fileName, param);
}
