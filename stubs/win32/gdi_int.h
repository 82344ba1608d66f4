/* gdi_int.h - part of libwin32.so (stand-in for gdi32): shared between gdi.c and draw.c. */
#ifndef W32_GDI_INT_H
#define W32_GDI_INT_H
#include "win32.h"
unsigned char *bm_row(W32Bitmap *b, int y);
uint32_t bm_get(W32Bitmap *b, int x, int y);
void bm_set(W32Bitmap *b, int x, int y, uint32_t c);
int is_stock(int h);
void dc_matrix(W32DC *dc, double m[6]);
W32Bitmap *dc_bitmap(W32DC *dc);
void *bitmap_gp(W32Bitmap *b);
void path_add(W32DC *dc, int x, int y, int type);
void font_release(W32Font *f);
#endif
