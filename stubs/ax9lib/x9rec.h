/* x9rec.h: the record core of the stand-in for the native X9 engine (see ax9lib.h).
 * A file is read whole into memory; its character data is held in ASCII whatever the file's
 * code page (image data and digital signatures of type 52 records are never translated), and
 * written back in the code page and length byte order asked for. Fields are addressed by
 * 1-based position and length as in ../../../shared/x9-records.md; items by (cash letter,
 * bundle, item), 1-based. */
#ifndef X9REC_H
#define X9REC_H

#include <stdio.h>
#include "ax9lib.h"

/* Result codes the stand-in returns; x9_message gives each one's text. */
enum {
    X9_OK = 0, X9_ERROR = 1, X9_BADPARAM = 2,
    X9_NOINPUT = 23,        /* no input named */
    X9_IOERROR = 24,        /* file can't be read or written, or is no X9.37 file */
    X9_NOTFOUND = 30,       /* addressed item/record/field not in the file */
    X9_STOPPED = 31,        /* the progress callback answered Stop */
    X9_IMAGELOAD = 87,      /* image could not be loaded */
    X9_NOTIMPL = 99,        /* entry not done by the stand-in */
    X9_ITEMFORMAT = 132,    /* items fail record format tests */
    X9_ITEMMISMATCH = 138,  /* items' 50 records don't match their 52 image data */
    X9_IMAGEMISSING = 150,  /* items without a readable image (may not print) */
    X9_IMAGEPROFILE = 151,  /* images don't conform to the X9.100-181 TIFF profile */
    X9_NOTBALANCED = 152,   /* control records don't match the items */
    X9_BADCHARS = 156,      /* characters outside the allowed set */
    X9_FILETYPE = 161,      /* code page or byte order other than asked */
    X9_DUPLICATES = 170     /* items already seen (duplicate test) */
};
const char *x9_message(int code); /* NULL for a code the stand-in never returns */

typedef struct {
    int type;          /* record type, from the first two characters; -1 if not digits */
    long len;          /* record length in bytes (without the 4 length bytes) */
    unsigned char *d;  /* the record; character data in ASCII */
    int item, bundle, cl; /* indexes into X9File's arrays, -1 when outside one */
} X9Rec;

typedef struct { int rec0, nrec; int cl, bu, it; } X9Item;  /* records rec0..rec0+nrec-1; address 1-based */
typedef struct { int hdr, ctl, item0, nitems, cl; } X9Bundle; /* 20 and 70 record index (-1 if none) */
typedef struct { int hdr, ctl, bundle0, nbundles; } X9CashLetter; /* 10 and 90 record index */

typedef struct {
    X9Rec *rec; int nrec, caprec;
    int ebcdic, motorola;  /* as read: EBCDIC data, big-endian lengths */
    int hdr, ctl;          /* 01 and 99 record index, -1 if none */
    X9Item *item; int nitem;
    X9Bundle *bundle; int nbundle;
    X9CashLetter *cl; int ncl;
} X9File;

/* Reading, building, writing */
X9File *x9_read(const char *path, int *rc);           /* NULL and *rc = X9_IOERROR/X9_NOINPUT when it can't */
X9File *x9_new(void);
X9Rec *x9_add(X9File *f, const unsigned char *d, long len); /* appends a copy (ASCII character data) */
X9Rec *x9_add_blank(X9File *f, int type);             /* appends an 80-character record of spaces with its type */
void x9_index(X9File *f);                              /* (re)builds items, bundles, cash letters */
void x9_free(X9File *f);
int x9_write(const X9File *f, const char *path, int ebcdic, int motorola); /* X9_OK or X9_IOERROR */
X9File *x9_subset(const X9File *f, const char *keepItem); /* kept items only (keepItem[i] for item i); empty bundles and
                                                            cash letters dropped; control records recomputed */

/* Control records */
void x9_balance(X9File *f);                            /* recompute 70/90/99 from the items */
int x9_check_balance(const X9File *f, char *msg, int size); /* number of control fields that differ; msg tells them */
long long x9_item_amount(const X9File *f, int item);
int x9_item_images(const X9File *f, int item);        /* its type 50 records */
int x9_item_index(const X9File *f, int cl, int bu, int it); /* -1 when not in the file */

/* Fields (1-based position) */
void x9_get(const X9Rec *r, int pos, int len, char *out);  /* out gets len chars + NUL (spaces past the end) */
long long x9_num(const X9Rec *r, int pos, int len);         /* -1 unless all digits */
void x9_put(X9Rec *r, int pos, int len, const char *s);     /* left-justified, space filled */
void x9_putnum(X9Rec *r, int pos, int len, long long v);    /* right-justified, zero filled */
typedef struct { int type, field, pos, len; char kind; const char *name; } X9FieldDef;
/* kind: 'N' digits, 'n' digits or blank, 'A' any; field numbers as listed in x9-records.md */
const X9FieldDef *x9_fielddef(int type, int field);        /* NULL when not known */
const X9FieldDef *x9_fielddefs(int *n);                    /* the whole table */

/* Character data */
unsigned char x9_e2a(unsigned char c);
unsigned char x9_a2e(unsigned char c);
int x9_char_spans(const X9Rec *r, long span[3][2]);   /* [start,end) byte ranges holding characters */
int x9_image(const X9Rec *r, unsigned char **img, long *len); /* image data of a 52 record; 0 ok, -1 malformed */

/* TIFF (x9-records.md, last section) */
typedef struct {
    int motorola;
    long width, height, rowsperstrip, stripoff, stripbytes;
    int bps, compression, photometric, fill, orientation, subfile, t6, resunit, nstrips, pages;
    double xres, yres;
    unsigned tags;      /* bit i set when x9_tifftags[i] is present */
    int privatetags;    /* tags 32768 and above */
    int badtypes;       /* required tags with an unexpected data type */
} X9Tiff;
extern const int x9_tifftags[15];                      /* 254 256 257 258 259 262 266 273 274 278 279 282 283 293 296 */
int x9_tiff_read(const unsigned char *d, long n, X9Tiff *t); /* 0, or -1 when not TIFF */
int x9_tiff_swap(unsigned char *d, long n);           /* rewrite in the other byte order in place; 0 or -1 */
int x9_tiff_eofb(const unsigned char *d, long n, const X9Tiff *t); /* 1 when the strip ends with EOFB */

/* Pick lists: one line per item, "cash letter,bundle,item,problems"; lines not starting with a
 * number are ignored when read. An empty list is an empty file. */
typedef struct { int cl, bu, it; } X9Addr;
int x9_pick_read(const char *path, X9Addr **list);     /* count, or -1 when unreadable; free(*list) */
int x9_pick_has(const X9Addr *list, int n, int cl, int bu, int it);
void x9_pick_line(FILE *fp, int cl, int bu, int it, const char *problems);

/* Parameters, progress, trace, paths */
int x9_progress(X9Parameters *p, int total, int cur, const char *desc); /* 1 when the callback says Stop */
void x9_data(X9Parameters *p, const char *fmt, ...);   /* append to szData, nDataLength = its length */
void x9_data_clear(X9Parameters *p);
extern char x9_workdir[X9_MAXPATH];
extern char x9_tracefile[X9_MAXPATH];
extern int x9_traceon;
void x9_trace(int error, const char *fmt, ...);        /* errors are written even while tracing is off */
FILE *x9_fopen(const char *path, const char *mode);    /* backslashes taken as slashes */
void x9_path(char *out, int size, const char *path);   /* the same for a name */
const char *x9_basename(const char *path);
/* Output name: szDestFileName when set, else the working folder (szWorkingDir, the one
 * ax9SetWorkDir set, or the source's folder) + the source's name + suffix. */
void x9_outname(const X9Parameters *p, const char *src, const char *suffix, char *out, int size);

#endif
