/* meta.h - part of libwin32.so (stand-in for gdi32): the metafile side.
 * Stands for: gdi32's enhanced (EMF) and classic (WMF) metafile recording DCs,
 * the metafile handles and their playback; plus the libgdiplus Metafile
 * entry points that must meet those handles.  Written by helper "meta".
 *
 * NOTES FOR HELPER "win32" (please read):
 * 1. meta.c DEFINES these exported entry points; do not define them elsewhere:
 *    CreateEnhMetaFile, CreateEnhMetaFileA, CreateEnhMetaFileW, CloseEnhMetaFile,
 *    CopyEnhMetaFile, CopyEnhMetaFileA, CopyEnhMetaFileW, DeleteEnhMetaFile,
 *    GetEnhMetaFile, GetEnhMetaFileA, GetEnhMetaFileBits, SetEnhMetaFileBits,
 *    GetEnhMetaFileHeader, PlayEnhMetaFile, EnumEnhMetaFile, PlayEnhMetaFileRecord,
 *    GdiComment, Escape,
 *    CreateMetaFile, CreateMetaFileA, CloseMetaFile, CopyMetaFile, CopyMetaFileA,
 *    CopyMetaFileW, DeleteMetaFile, GetMetaFile, GetMetaFileA, GetMetaFileBitsEx,
 *    SetMetaFileBitsEx, PlayMetaFile, EnumMetaFile, PlayMetaFileRecord,
 *    GetWinMetaFileBits, SetWinMetaFileBits,
 *    GdipCreateMetafileFromEmf, GdipCreateMetafileFromWmf, GdipGetHemfFromMetafile.
 * 2. MONO_CONFIG: please add, next to your other gdiplus <dllentry> lines:
 *      <dllentry dll="libwin32.so" name="GdipCreateMetafileFromEmf" target="GdipCreateMetafileFromEmf"/>
 *      <dllentry dll="libwin32.so" name="GdipCreateMetafileFromWmf" target="GdipCreateMetafileFromWmf"/>
 *      <dllentry dll="libwin32.so" name="GdipGetHemfFromMetafile" target="GdipGetHemfFromMetafile"/>
 *    (same dll path form as your existing lines).
 * 3. The metafile DC is made by meta.c with w32_new_dc(W32_ENHMETADC or
 *    W32_METADC); meta.c sets dc->meta.  CloseEnhMetaFile/CloseMetaFile free
 *    the DC (meta.c calls DeleteDC on it after clearing dc->meta).  If
 *    DeleteDC is called on a DC whose dc->meta is still set, please call
 *    meta_dc_deleted(dc) first.  GetObjectType must answer W32_ENHMETAFILE /
 *    W32_METAFILE for the handles meta.c allocates with those types, and
 *    DeleteObject on such a handle may call meta_delete_handle(h).
 * 4. meta.c calls your exported entry points by their Windows names (weak
 *    references, so missing ones are skipped): MoveToEx, LineTo, Polyline,
 *    PolylineTo, Polygon, PolyPolygon, PolyPolyline, PolyBezier, PolyBezierTo,
 *    Rectangle, Ellipse, RoundRect, Arc, Pie, Chord, BeginPath, EndPath,
 *    CloseFigure, FillPath, StrokePath, StrokeAndFillPath, ExtTextOutW,
 *    SetPixelV, CreatePen, ExtCreatePen, CreateBrushIndirect, CreateFontIndirectA,
 *    GetStockObject, SelectObject, DeleteObject, SetTextColor, SetBkColor,
 *    SetBkMode, SetTextAlign, SetPolyFillMode, SetROP2, SetStretchBltMode,
 *    SaveDC, RestoreDC, SetGraphicsMode, SetWorldTransform, IntersectClipRect,
 *    SelectClipRgn, CreateCompatibleDC, DeleteDC, StretchBlt,
 *    GetTextExtentPoint32A (n = byte length of a NUL-terminated UTF-8 string),
 *    with the Windows argument lists (handles as int, pointers as pointers).
 *    ExtTextOutW must take UTF-16 text.
 * 5. Beware: libgdiplus's GdipBitmapLockBits writes private fields after the
 *    public BitmapData (palette pointer etc.): a stack GpBitmapData overflows.
 *    Give it a buffer of 512 bytes (a union), as meta.c and imgctl.c do.
 */
#ifndef W32_META_H
#define W32_META_H
#include "win32.h"

/* drawing hooks: gdi.c does  if (dc->meta) return meta_X(dc, ...);  */
int meta_LineTo(W32DC *dc, int x, int y);
int meta_Polyline(W32DC *dc, const W32POINT *pts, int n);
int meta_PolylineTo(W32DC *dc, const W32POINT *pts, int n);
int meta_Polygon(W32DC *dc, const W32POINT *pts, int n);
int meta_PolyPolygon(W32DC *dc, const W32POINT *pts, const int32_t *counts, int npolys);
int meta_PolyPolyline(W32DC *dc, const W32POINT *pts, const int32_t *counts, int npolys);
int meta_PolyBezier(W32DC *dc, const W32POINT *pts, int n);
int meta_PolyBezierTo(W32DC *dc, const W32POINT *pts, int n);
int meta_Rectangle(W32DC *dc, int l, int t, int r, int b);
int meta_Ellipse(W32DC *dc, int l, int t, int r, int b);
int meta_RoundRect(W32DC *dc, int l, int t, int r, int b, int w, int h);
int meta_Arc(W32DC *dc, int l, int t, int r, int b, int xs, int ys, int xe, int ye);
int meta_Pie(W32DC *dc, int l, int t, int r, int b, int xs, int ys, int xe, int ye);
int meta_Chord(W32DC *dc, int l, int t, int r, int b, int xs, int ys, int xe, int ye);
int meta_BeginPath(W32DC *dc);
int meta_EndPath(W32DC *dc);
int meta_CloseFigure(W32DC *dc);
int meta_StrokePath(W32DC *dc);
int meta_FillPath(W32DC *dc);
int meta_StrokeAndFillPath(W32DC *dc);
int meta_FillRect(W32DC *dc, const W32RECT *rc, int hbr);
int meta_FillRgn(W32DC *dc, int hrgn, int hbr);
int meta_ExtTextOutA(W32DC *dc, int x, int y, uint32_t opts, const W32RECT *rc, const char *s, int n, const int32_t *dx);
int meta_ExtTextOutW(W32DC *dc, int x, int y, uint32_t opts, const W32RECT *rc, const uint16_t *s, int n, const int32_t *dx);
int meta_TextOutA(W32DC *dc, int x, int y, const char *s, int n);
int meta_TextOutW(W32DC *dc, int x, int y, const uint16_t *s, int n);
COLORREF meta_SetPixel(W32DC *dc, int x, int y, COLORREF c);
int meta_SetPixelV(W32DC *dc, int x, int y, COLORREF c);
int meta_BitBlt(W32DC *dc, int x, int y, int w, int h, int hdcSrc, int xs, int ys, uint32_t rop);
int meta_StretchBlt(W32DC *dc, int x, int y, int w, int h, int hdcSrc, int xs, int ys, int ws, int hs, uint32_t rop);
int meta_PatBlt(W32DC *dc, int x, int y, int w, int h, uint32_t rop);
int meta_AlphaBlend(W32DC *dc, int x, int y, int w, int h, int hdcSrc, int xs, int ys, int ws, int hs, uint32_t blend);
int meta_TransparentBlt(W32DC *dc, int x, int y, int w, int h, int hdcSrc, int xs, int ys, int ws, int hs, uint32_t crTransparent);
int meta_GradientFill(W32DC *dc, const void *vert, uint32_t nvert, const void *mesh, uint32_t nmesh, uint32_t mode);

/* state notifications: gdi.c updates dc->s first, then calls meta_X(dc, ...) */
int meta_SelectObject(W32DC *dc, int h);
int meta_SetTextColor(W32DC *dc, COLORREF c);
int meta_SetBkColor(W32DC *dc, COLORREF c);
int meta_SetBkMode(W32DC *dc, int mode);
int meta_SetTextAlign(W32DC *dc, uint32_t align);
int meta_SetPolyFillMode(W32DC *dc, int mode);
int meta_SetROP2(W32DC *dc, int rop2);
int meta_SetMapMode(W32DC *dc, int mode);
int meta_SetWindowOrgEx(W32DC *dc, int x, int y);
int meta_SetWindowExtEx(W32DC *dc, int x, int y);
int meta_SetViewportOrgEx(W32DC *dc, int x, int y);
int meta_SetViewportExtEx(W32DC *dc, int x, int y);
int meta_SetWorldTransform(W32DC *dc, const W32XFORM *xf);
int meta_ModifyWorldTransform(W32DC *dc, const W32XFORM *xf, int mode);
int meta_SaveDC(W32DC *dc);
int meta_RestoreDC(W32DC *dc, int n);
int meta_MoveToEx(W32DC *dc, int x, int y);
int meta_SetTextCharacterExtra(W32DC *dc, int extra);
int meta_SetStretchBltMode(W32DC *dc, int mode);
int meta_SelectClipRgn(W32DC *dc, int hrgn);
int meta_ExtSelectClipRgn(W32DC *dc, int hrgn, int mode);
int meta_IntersectClipRect(W32DC *dc, int l, int t, int r, int b);
int meta_SetGraphicsMode(W32DC *dc, int mode);

/* lifetime notifications (optional, see note 3) */
void meta_dc_deleted(W32DC *dc);
int  meta_delete_handle(int h);   /* 1 if h was a metafile handle and is freed */
int  meta_alias_type(int h);      /* GetObjectType of a Metafile.GetHenhmetafile value, else 0 */
#endif
