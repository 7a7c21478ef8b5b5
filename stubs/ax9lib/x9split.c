/* x9split.c: stand-in X9 engine entries that split and merge files, cash letters and bundles
 * (see x9util.h). Every file written has its own headers and recomputed controls; items are kept
 * as they are (nonABAtoCredit changes nothing). */
#include <stdlib.h>
#include <string.h>
#include "x9util.h"

/* Cash letter c of f onto o: its bundles as they are, all its items in its first bundle (merge),
 * or its bundles cut so that none holds more than max items. */
static void put_cl(X9File *o, const X9File *f, int c, int merge, int max, const int *all)
{
    const X9CashLetter *cl = &f->cl[c];
    x9_cl(o, f, c, 0);
    if (merge && cl->nbundles) {
        int n = 0;
        for (int k = 0; k < cl->nbundles; k++) n += f->bundle[cl->bundle0 + k].nitems;
        x9_bundle(o, f, cl->bundle0, all + f->bundle[cl->bundle0].item0, n);
    } else
        for (int b = cl->bundle0; b < cl->bundle0 + cl->nbundles; b++) {
            int n = f->bundle[b].nitems, step = max > 0 && max < n ? max : n ? n : 1;
            for (int k = 0; k == 0 || k < n; k += step) x9_bundle(o, f, b, all + f->bundle[b].item0 + k, n - k < step ? n - k : step);
        }
    x9_cl(o, f, c, 1);
}

static int *indexes(int n)
{
    int *a = malloc((n + 1) * sizeof *a);
    for (int i = 0; i < n; i++) a[i] = i;
    return a;
}

static int write_part(X9File *o, const X9Parameters *p, const char *fileName, const char *suffix, int *rc)
{
    char base[X9_MAXPATH * 2], out[X9_MAXPATH * 3];
    x9_outname(p, fileName, "", base, sizeof base);
    snprintf(out, sizeof out, "%s%s", base, suffix);
    int r = x9_write(o, out, o->ebcdic, o->motorola);
    if (*rc == X9_OK) *rc = r;
    x9_free(o);
    return r;
}

/* One file per bundle (<destination or source>_<cash letter>_<bundle>.937) or per cash letter
 * (<…>_<cash letter>.937); their names are listed in szData. */
static int split(const char *fileName, X9Parameters *param, int bundles)
{
    int rc, *all;
    char suffix[32];
    X9File *f = x9_read(fileName, &rc);
    if (!f) return rc;
    all = indexes(f->nitem);
    x9_data_clear(param);
    for (int c = 0; c < f->ncl; c++)
        for (int k = 0; k < (bundles ? f->cl[c].nbundles : 1); k++) {
            int b = f->cl[c].bundle0 + k;
            X9File *o = x9_begin(f);
            if (bundles) {
                x9_cl(o, f, c, 0);
                x9_bundle(o, f, b, all + f->bundle[b].item0, f->bundle[b].nitems);
                x9_cl(o, f, c, 1);
                snprintf(suffix, sizeof suffix, "_%d_%d.937", c + 1, k + 1);
            } else {
                put_cl(o, f, c, 0, 0, all);
                snprintf(suffix, sizeof suffix, "_%d.937", c + 1);
            }
            x9_end(o, f);
            if (write_part(o, param, fileName, suffix, &rc) == X9_OK) x9_data(param, "%s%s\n", x9_basename(fileName), suffix);
        }
    free(all); x9_free(f);
    return rc;
}

int ax9SplitBundle(const char *fileName, X9Parameters *param) { return split(fileName, param, 1); }
int ax9SplitCashLetter(const char *fileName, X9Parameters *param) { return split(fileName, param, 0); }

/* The cash letters of the files named, in order, under the first file's 01 and 99 records. */
static int join(char names[][X9_MAXPATH], int n, const char *fileName, X9Parameters *param)
{
    int rc;
    char out[X9_MAXPATH * 2];
    X9File *first = x9_read(names[0], &rc), *o;
    if (!first) return rc;
    o = x9_begin(first);
    for (int i = 0; i < n && rc == X9_OK; i++) {
        X9File *g = i ? x9_read(names[i], &rc) : first;
        if (!g) break;
        int *all = indexes(g->nitem);
        for (int c = 0; c < g->ncl; c++) put_cl(o, g, c, 0, 0, all);
        free(all);
        if (g != first) x9_free(g);
        if (x9_stop(param, n, i + 1)) rc = X9_STOPPED;
    }
    x9_end(o, first);
    if (rc == X9_OK) rc = x9_save(o, param, fileName, "_MERGED.937", NULL, out, sizeof out);
    x9_data_clear(param);
    if (rc == X9_OK) x9_data(param, "%d files merged into %s\n", n, out);
    x9_free(o); x9_free(first);
    return rc;
}

/* The file and the auxiliary file joined. */
int ax9Merge(const char *fileName, X9Parameters *param)
{
    char names[2][X9_MAXPATH];
    if (!param->szAuxFileName[0]) return X9_NOINPUT;
    snprintf(names[0], X9_MAXPATH, "%s", fileName);
    snprintf(names[1], X9_MAXPATH, "%s", param->szAuxFileName);
    return join(names, 2, fileName, param);
}

/* fileName lists the X9.37 files to join, one a line. */
int ax9MergeFiles(const char *fileName, X9Parameters *param)
{
    char (*names)[X9_MAXPATH] = NULL, line[X9_MAXPATH];
    int n = 0, rc;
    FILE *fp = x9_fopen(fileName, "r");
    if (!fp) return X9_IOERROR;
    while (fgets(line, sizeof line, fp)) {
        x9_trim(line);
        if (!line[0]) continue;
        names = realloc(names, (n + 1) * sizeof *names);
        strcpy(names[n++], line);
    }
    fclose(fp);
    rc = n ? join(names, n, fileName, param) : X9_NOINPUT;
    free(names);
    return rc;
}

/* mode 0: all cash letters into the first one; 1: each cash letter's bundles into its first;
 * 2: bundles cut at nMaxBundleItems (0: no limit), bundle sequence numbers renumbered. */
static int restructure(const char *fileName, X9Parameters *param, X9Conversions *conversions, int mode, const char *suffix)
{
    int rc, *all;
    char out[X9_MAXPATH * 2];
    X9File *f = x9_read(fileName, &rc);
    if (!f) return rc;
    all = indexes(f->nitem);
    X9File *o = x9_begin(f);
    if (mode == 0 && f->ncl) {
        x9_cl(o, f, 0, 0);
        for (int b = 0; b < f->nbundle; b++) x9_bundle(o, f, b, all + f->bundle[b].item0, f->bundle[b].nitems);
        x9_cl(o, f, 0, 1);
    }
    for (int c = 0; mode && c < f->ncl; c++) put_cl(o, f, c, mode == 1, mode == 2 ? param->nMaxBundleItems : 0, all);
    x9_end(o, f);
    if (mode == 2) x9_renumber(o);
    rc = x9_save(o, param, fileName, suffix, conversions, out, sizeof out);
    x9_data_clear(param);
    x9_data(param, "%d cash letters, %d bundles written to %s\n", o->ncl, o->nbundle, out);
    free(all); x9_free(o); x9_free(f);
    return rc;
}

int ax9Read937Write937MergeCLEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2, X9Conversions *conversions)
{
    (void)param2;
    return restructure(fileName, param, conversions, 0, "_MERGECL.937");
}

int ax9Read937Write937MergeBUEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2, X9Conversions *conversions)
{
    (void)param2;
    return restructure(fileName, param, conversions, 1, "_MERGEBU.937");
}

int ax9Read937Write937LimitBU(const char *fileName, X9Parameters *param, X9Conversions *conversions)
{
    return restructure(fileName, param, conversions, 2, "_LIMITBU.937");
}
