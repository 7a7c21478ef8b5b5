/* x9sort.c: stand-in X9 engine entries that sort and group items and find duplicates (see
 * x9util.h). Sorts reorder the items of each cash letter, each item taking the next place in the
 * cash letter's bundles (whose item counts stay), and recompute the controls. The file set
 * index becomes the output's File ID Modifier. Where an auxiliary file is given to a sort it
 * lists key values, one a line: items with a listed key come first, in the list's order. */
#include <stdlib.h>
#include <string.h>
#include <limits.h>
#include "x9util.h"

enum { K_SEQ, K_PAYOR, K_BOFD, K_BOFDACCT, K_FIELD, K_MICR, K_DUPS, K_DUPSNOAMT };
typedef struct { int item, rank; char k[5][48]; } Key;
static int dirs[5];   /* per key: 0 ignored, 1 ascending, 2 descending (qsort has no context) */

/* Digit strings compare as numbers, others as text. */
static int cmpval(const char *a, const char *b)
{
    size_t la = strlen(a), lb = strlen(b);
    if (la && lb && strspn(a, "0123456789") == la && strspn(b, "0123456789") == lb) {
        while (*a == '0' && a[1]) a++, la--;
        while (*b == '0' && b[1]) b++, lb--;
        if (la != lb) return la < lb ? -1 : 1;
    }
    return strcmp(a, b);
}

static int cmpkey(const void *x, const void *y)
{
    const Key *a = x, *b = y;
    if (a->rank != b->rank) return a->rank < b->rank ? -1 : 1;
    for (int k = 0; k < 5; k++) {
        int c = dirs[k] ? cmpval(a->k[k], b->k[k]) : 0;
        if (c) return dirs[k] == 2 ? -c : c;
    }
    return a->item - b->item;
}

static void key_of(const X9File *f, int i, int kind, int record, int field, Key *k)
{
    char route[32], onus[32], aux[32], amount[32];
    int ret = f->rec[f->item[i].rec0].type == 31;
    memset(k, 0, sizeof *k);
    k->item = i;
    x9_micr(f, i, route, onus, aux, amount);
    switch (kind) {
    case K_SEQ: x9_item_field(f, i, ret ? 31 : 25, ret ? 54 : 58, 15, k->k[0]); break;
    case K_PAYOR: strcpy(k->k[0], route); break;
    case K_BOFDACCT: x9_item_field(f, i, ret ? 32 : 26, 36, 18, k->k[1]); /* fall through */
    case K_BOFD: x9_item_field(f, i, ret ? 32 : 26, 4, 9, k->k[0]); break;
    case K_FIELD: {
        int r = x9_locate(f, f->item[i].cl, f->item[i].bu, f->item[i].it, record, 1), pos, len;
        char kind2;
        if (r >= 0 && x9_field(&f->rec[r], field, &pos, &len, &kind2) == 0 && len < 48) x9_get(&f->rec[r], pos, len, k->k[0]);
        x9_trim(k->k[0]);
        break;
    }
    case K_MICR:
        strcpy(k->k[0], route);
        x9_split_onus(onus, aux, k->k[1], k->k[2]);
        strcpy(k->k[3], amount);
        x9_item_field(f, i, ret ? 31 : 25, ret ? 69 : 18, 1, k->k[4]);
        break;
    default:
        strcpy(k->k[0], route); strcpy(k->k[1], onus); strcpy(k->k[2], aux);
        if (kind == K_DUPS) strcpy(k->k[3], amount);
    }
}

/* Keys of all items, ranked by the values the list file names (NULL or "": none). */
static Key *keys(const X9File *f, int kind, int record, int field, const char *listFile, int *rc)
{
    Key *k = calloc(f->nitem + 1, sizeof *k);
    char (*list)[48] = NULL, line[64];
    int n = 0;
    FILE *fp = listFile && *listFile ? x9_fopen(listFile, "r") : NULL;
    *rc = listFile && *listFile && !fp ? X9_IOERROR : X9_OK;
    while (fp && fgets(line, sizeof line, fp)) {
        x9_trim(line);
        if (!line[0]) continue;
        list = realloc(list, (n + 1) * sizeof *list);
        snprintf(list[n++], 48, "%.47s", line);
    }
    if (fp) fclose(fp);
    for (int i = 0; i < f->nitem; i++) {
        key_of(f, i, kind, record, field, &k[i]);
        k[i].rank = INT_MAX;
        char both[100];
        snprintf(both, sizeof both, "%s%s", k[i].k[0], k[i].k[1]);
        for (int j = 0; j < n && k[i].rank == INT_MAX; j++)
            if (!strcmp(list[j], k[i].k[0]) || !strcmp(list[j], both)) k[i].rank = j;
    }
    free(list);
    return k;
}

static void sort_cls(const X9File *f, Key *k, const int *d)
{
    memcpy(dirs, d, sizeof dirs);
    for (int c = 0; c < f->ncl; c++) {
        int a = f->cl[c].nbundles ? f->bundle[f->cl[c].bundle0].item0 : 0, n = 0;
        for (int b = 0; b < f->cl[c].nbundles; b++) n += f->bundle[f->cl[c].bundle0 + b].nitems;
        qsort(k + a, n, sizeof *k, cmpkey);
    }
}

/* Writes f with its items in the order of k (per cash letter, into the same places). */
static int write_order(const X9File *f, const Key *k, X9Parameters *p, const char *fileName, const char *suffix)
{
    int *order = malloc((f->nitem + 1) * sizeof *order), rc;
    char out[X9_MAXPATH * 2];
    for (int i = 0; i < f->nitem; i++) order[i] = k[i].item;
    X9File *o = x9_begin(f);
    for (int c = 0; c < f->ncl; c++) {
        x9_cl(o, f, c, 0);
        for (int b = f->cl[c].bundle0; b < f->cl[c].bundle0 + f->cl[c].nbundles; b++)
            x9_bundle(o, f, b, order + f->bundle[b].item0, f->bundle[b].nitems);
        x9_cl(o, f, c, 1);
    }
    x9_end(o, f);
    x9_fileset(o, p->nFileSet);
    rc = x9_save(o, p, fileName, suffix, NULL, out, sizeof out);
    x9_data_clear(p);
    x9_data(p, "%d items sorted into %s\n", f->nitem, out);
    x9_free(o); free(order);
    return rc;
}

static int sort_job(const char *fileName, X9Parameters *p, int kind, const int *d, const char *listFile)
{
    int rc;
    X9File *f = x9_read(fileName, &rc);
    if (!f) return rc;
    Key *k = keys(f, kind, p->nRecord, p->nField, listFile, &rc);
    if (rc == X9_OK) {
        sort_cls(f, k, d);
        rc = x9_stop(p, f->nitem, f->nitem) ? X9_STOPPED : write_order(f, k, p, fileName, "_SORT.937");
    }
    free(k); x9_free(f);
    return rc;
}

static const int asc1[5] = { 1 }, asc2[5] = { 1, 1 };

/* Sort's name gives no field: the items' ECE institution item sequence numbers order them. */
int ax9Sort(const char *fileName, X9Parameters *param) { return sort_job(fileName, param, K_SEQ, asc1, NULL); }
int ax9SortPayor(const char *fileName, X9Parameters *param) { return sort_job(fileName, param, K_PAYOR, asc1, param->szAuxFileName); }
int ax9SortBofd(const char *fileName, X9Parameters *param) { return sort_job(fileName, param, K_BOFD, asc1, param->szAuxFileName); }
int ax9SortBofdAccount(const char *fileName, X9Parameters *param) { return sort_job(fileName, param, K_BOFDACCT, asc2, param->szAuxFileName); }
int ax9SortItems(const char *fileName, X9Parameters *param) { return sort_job(fileName, param, K_FIELD, asc1, NULL); }

/* Route, account, check (serial) number, amount and the EPC as the special field, in that
 * priority, each ascending, descending or left out; putData takes no part in a sort. */
int ax9SortMicr(const char *fileName, X9Parameters *param, X9MicrSortOrder *sort)
{
    int d[5] = { sort->nSortOrderRoute, sort->nSortOrderAccount, sort->nSortOrderCheck, sort->nSortOrderAmount, sort->nSortOrderSpecial };
    return sort_job(fileName, param, K_MICR, d, NULL);
}

/* Each cash letter's items grouped by BOFD deposit account (26 record) into one bundle per
 * account, each bundle's header a copy of the cash letter's first. */
int ax9GroupAccount(const char *fileName, X9Parameters *param)
{
    int rc;
    char out[X9_MAXPATH * 2];
    static const int acct[5] = { 0, 1 };
    X9File *f = x9_read(fileName, &rc);
    if (!f) return rc;
    Key *k = keys(f, K_BOFDACCT, 0, 0, param->szAuxFileName, &rc);
    int *order = malloc((f->nitem + 1) * sizeof *order);
    if (rc == X9_OK) {
        sort_cls(f, k, acct);
        for (int i = 0; i < f->nitem; i++) order[i] = k[i].item;
        X9File *o = x9_begin(f);
        for (int c = 0; c < f->ncl; c++) {
            int b0 = f->cl[c].nbundles ? f->cl[c].bundle0 : -1, a = b0 >= 0 ? f->bundle[b0].item0 : 0, end = a;
            for (int b = 0; b < f->cl[c].nbundles; b++) end += f->bundle[b0 + b].nitems;
            x9_cl(o, f, c, 0);
            for (int s = a, e; s < end; s = e) {
                for (e = s + 1; e < end && !strcmp(k[e].k[1], k[s].k[1]); e++) ;
                x9_bundle(o, f, b0, order + s, e - s);
            }
            x9_cl(o, f, c, 1);
        }
        x9_end(o, f);
        x9_renumber(o);
        x9_fileset(o, param->nFileSet);
        rc = x9_save(o, param, fileName, "_GROUP.937", NULL, out, sizeof out);
        x9_data_clear(param);
        x9_data(param, "%d items in %d bundles written to %s\n", f->nitem, o->nbundle, out);
        x9_free(o);
    }
    free(order); free(k); x9_free(f);
    return rc;
}

/* Cutter sort for printing nUp items a page: the pages, cut and stacked, give the items in file
 * order (item k of n goes to page k mod P, place k / P, P = ceil(n / nUp)). */
int ax9CutterSortEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2)
{
    int rc;
    (void)param2;
    X9File *f = x9_read(fileName, &rc);
    if (!f) return rc;
    Key *k = calloc(f->nitem + 1, sizeof *k);
    for (int c = 0, a = 0; c < f->ncl; c++) {
        int n = 0, m = 0, up = param->nUp > 1 ? param->nUp : 1;
        for (int b = 0; b < f->cl[c].nbundles; b++) n += f->bundle[f->cl[c].bundle0 + b].nitems;
        int pages = (n + up - 1) / up;
        for (int pg = 0; pg < pages; pg++)
            for (int j = 0; j < up; j++)
                if (j * pages + pg < n) k[a + m++].item = a + j * pages + pg;
        a += n;
    }
    rc = write_order(f, k, param, fileName, "_CUTTER.937");
    free(k); x9_free(f);
    return rc;
}

/* Duplicates: items from startItem on (1-based place in the file) with the same payor routing,
 * on-us and auxiliary on-us (and amount) as an item before them. They are listed in the pick
 * list (szPickFileName, else <source>_DUPS.txt), the items they repeat in szPickFileTwo when
 * named, and the file is written sorted by those fields so that duplicates lie together. */
static int dups(const char *fileName, X9Parameters *param, int *count, int startItem, X9ParametersExtra *extra, int kind)
{
    int rc;
    char out[X9_MAXPATH * 2];
    static const int all4[5] = { 1, 1, 1, 1 };
    X9File *f = x9_read(fileName, &rc);
    if (!f) return rc;
    Key *k = keys(f, kind, 0, 0, NULL, &rc), *g = malloc((f->nitem + 1) * sizeof *g);
    memcpy(g, k, f->nitem * sizeof *g);
    memcpy(dirs, all4, sizeof dirs);
    qsort(g, f->nitem, sizeof *g, cmpkey);
    x9_name(param->szPickFileName, param, fileName, "_DUPS.txt", out, sizeof out);
    FILE *pick = x9_fopen(out, "w"), *two = extra->szPickFileTwo[0] ? x9_fopen(extra->szPickFileTwo, "w") : NULL;
    *count = 0;
    for (int i = 1; pick && i < f->nitem; i++) {
        const X9Item *d = &f->item[g[i].item], *o = &f->item[g[i - 1].item];
        for (int j = i - 1; j > 0 && !memcmp(g[j - 1].k, g[i].k, sizeof g[i].k); j--) o = &f->item[g[j - 1].item];
        if (memcmp(g[i].k, g[i - 1].k, sizeof g[i].k) || g[i].item + 1 < startItem) continue;
        char what[64];
        snprintf(what, sizeof what, "DUPLICATE of %d,%d,%d", o->cl, o->bu, o->it);
        x9_pick_line(pick, d->cl, d->bu, d->it, what);
        if (two) x9_pick_line(two, o->cl, o->bu, o->it, "DUPLICATED");
        ++*count;
    }
    if (pick) fclose(pick);
    if (two) fclose(two);
    sort_cls(f, k, all4);
    rc = !pick ? X9_IOERROR : write_order(f, k, param, fileName, "_SORT.937");
    x9_data(param, "%d duplicate items\n", *count);
    free(g); free(k); x9_free(f);
    return rc;
}

int ax9SortDups(const char *fileName, X9Parameters *param, int *duplicateCount, int startItem, X9ParametersExtra *extra)
{
    return dups(fileName, param, duplicateCount, startItem, extra, K_DUPS);
}

int ax9SortDupsWithoutAmount(const char *fileName, X9Parameters *param, int *duplicateCount, int startItem, X9ParametersExtra *extra)
{
    return dups(fileName, param, duplicateCount, startItem, extra, K_DUPSNOAMT);
}

/* History file (the stand-in's own form): one line per item seen, "routing,on-us,auxiliary
 * on-us,amount,file". The items of the file already in it are reported in szData (X9_DUPLICATES);
 * add also records the file's new items in it. */
static int history(const char *fileName, const char *histName, X9Parameters *param, int add)
{
    int rc, n = 0, found = 0;
    char (*seen)[128] = NULL, line[512];
    if (!histName || !*histName) return X9_NOINPUT;
    X9File *f = x9_read(fileName, &rc);
    if (!f) return rc;
    FILE *fp = x9_fopen(histName, "r");
    while (fp && fgets(line, sizeof line, fp)) {
        char *c = line;
        for (int commas = 0; *c && commas < 4; c++) commas += *c == ',';
        if (c > line) c[-1] = 0;
        seen = realloc(seen, (n + 1) * sizeof *seen);
        snprintf(seen[n++], 128, "%.127s", line);
    }
    if (fp) fclose(fp);
    fp = add ? x9_fopen(histName, "a") : NULL;
    if (add && !fp) rc = X9_IOERROR;
    x9_data_clear(param);
    for (int i = 0; i < f->nitem && rc == X9_OK; i++) {
        char route[32], onus[32], aux[32], amount[32], key[128];
        int j;
        x9_micr(f, i, route, onus, aux, amount);
        snprintf(key, sizeof key, "%s,%s,%s,%s", route, onus, aux, amount);
        for (j = 0; j < n && strcmp(seen[j], key); j++) ;
        if (j < n) { if (found++ < 40) x9_data(param, "Item %d,%d,%d is a duplicate: %s\n", f->item[i].cl, f->item[i].bu, f->item[i].it, key); continue; }
        if (!fp) continue;
        fprintf(fp, "%s,%s\n", key, x9_basename(fileName));
        seen = realloc(seen, (n + 1) * sizeof *seen);
        strcpy(seen[n++], key);
    }
    if (fp) fclose(fp);
    x9_data(param, "%d of %d items already in the history\n", found, f->nitem);
    free(seen); x9_free(f);
    return rc != X9_OK ? rc : found ? X9_DUPLICATES : X9_OK;
}

int ax9DupFileTest(const char *fileName, const char *histName, X9Parameters *param) { return history(fileName, histName, param, 0); }
int ax9DupFileTestAdd(const char *fileName, const char *histName, X9Parameters *param) { return history(fileName, histName, param, 1); }
