/* part1.c: entry points of the stand-in X9 engine (see ax9lib.h) that the program's own jobs reach. */
#include "x9rec.h"
