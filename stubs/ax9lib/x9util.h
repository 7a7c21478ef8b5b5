/* x9util.h: helpers shared by the entry points of the stand-in for the native X9 engine
 * (see ax9lib.h): the library's public calls beyond the program's own jobs (facts, lists,
 * fields, split/merge, sorts, returns, other formats, MICR parsing). */
#ifndef X9UTIL_H
#define X9UTIL_H

#include "x9rec.h"

/* Output: `explicit` when set, else the working folder + the source's name + suffix (the
 * destination file is not used, so secondary outputs such as pick lists never take its name). */
void x9_name(const char *explicit_, const X9Parameters *p, const char *src, const char *suffix, char *out, int size);
/* Writes f in the code page and length byte order asked (Unknown: as read); with convertImages
 * each TIFF is turned into the TIFF byte order asked. */
int x9_write_conv(X9File *f, const char *path, const X9Conversions *c, int convertImages);
/* Writes f to the destination (x9_outname with suffix); the name into out. */
int x9_save(X9File *f, const X9Parameters *p, const char *src, const char *suffix, const X9Conversions *c, char *out, int size);

/* Record of type `type` at an address, occurrence-th of its kind (0 taken as 1): 01/99 in the
 * file, 10/90 of the cash letter, 20/70 of the bundle, other types in the item (item 0: the
 * bundle's records outside items). -1 when none. */
int x9_locate(const X9File *f, int cl, int bu, int it, int type, int occ);
/* Position, length and kind of a field; types 32/35 have the layouts of 26/28, 33 its own; a 52
 * record adds 15 Image Reference Key, 16 Length of Digital Signature, 18 Length of Image Data.
 * 0, or -1 when the record has no such field. */
int x9_field(const X9Rec *r, int field, int *pos, int *len, char *kind);
void x9_trim(char *s);                                  /* trailing spaces, CR and LF removed */

/* Copies records [a, b) of f onto o. */
void x9_copy(X9File *o, const X9File *f, int a, int b);
void x9_copy_item(X9File *o, const X9File *f, int item);
/* Copies record i of f (or a blank record of `type` when i < 0). */
X9Rec *x9_copy_or_blank(X9File *o, const X9File *f, int i, int type);
/* Structure builder: x9_begin gives o with f's file header; x9_cl copies cash letter c's 10
 * (end 0, with the cash letter's records outside bundles) or 90 (end 1); x9_bundle a copy of
 * bundle b's 20 (with its records outside items), the items listed, and its 70 (c or b < 0: blank
 * records); x9_end the 99, then indexes and balances o. */
X9File *x9_begin(const X9File *f);
void x9_cl(X9File *o, const X9File *f, int c, int end);
void x9_bundle(X9File *o, const X9File *f, int b, const int *items, int n);
void x9_end(X9File *o, const X9File *f);

/* Item values (ASCII, trailing spaces removed). */
void x9_item_field(const X9File *f, int item, int type, int pos, int len, char *out);
void x9_micr(const X9File *f, int item, char *route, char *onus, char *aux, char *amount);
void x9_split_onus(const char *onus, const char *aux, char *account, char *serial);
int x9_aba(const char *route);                          /* 1 when 9 digits with a valid check digit */
/* Sequence number given in arSequence (digits); -1 when none. */
long long x9_sequence(const X9Parameters *p);

/* Items whose record/field/occurrence holds a value listed (one a line) in valuesFile;
 * occurrence 0 means any. keep[] gets 1 for them; the count, or -1 when the list can't be read. */
int x9_find(const X9File *f, const char *valuesFile, int record, int field, int occ, char *keep);
/* keep[] from a pick list (or all items when path is empty); the count, -1 when unreadable. */
int x9_pick_keep(const X9File *f, const char *path, char *keep);
int x9_stop(X9Parameters *p, int total, int cur);       /* progress; 1 when told to stop */
/* The file set index as the output's File ID Modifier: 1-26 A-Z, 27-36 0-9; others leave it. */
void x9_fileset(X9File *f, int index);
/* Bundle sequence numbers (where numeric) renumbered 1.. within each cash letter. */
void x9_renumber(X9File *f);

/* CSV: one line per record, its fields comma separated (see x9convert.c). */
int x9_csv_write(const X9File *f, const char *path, int sit);
X9File *x9_csv_read(const char *path, int *rc);

/* Hex of binary data, and back (len of the result). */
void x9_hex(FILE *fp, const unsigned char *d, long n);
unsigned char *x9_unhex(const char *s, long *len);

#endif
