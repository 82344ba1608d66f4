#!/bin/sh
# Prints Mono config $1 with, before its general gdiplus dllmap, a dllmap that
# redirects the GDI+ functions taking or giving Win32 handles to library $2
# (the libwin32.so stand-in). Part of stubs/mono (stand-in glue for Mono).
src="$1"; lib="$2"
entries=""
for f in GdipCreateFromHDC GdipGetDC GdipReleaseDC GdipCreateBitmapFromHBITMAP GdipCreateHBITMAPFromBitmap \
         GdipCreateMetafileFromEmf GdipCreateMetafileFromWmf GdipGetHemfFromMetafile GdipCreateFont GdipDeleteFont \
         GdipDeleteGraphics; do
  entries="$entries\\
\\t\\t<dllentry dll=\"$lib\" name=\"$f\" target=\"$f\"/>"
done
block=""
for d in gdiplus gdiplus.dll; do
  block="$block\\
\\t<dllmap dll=\"$d\">$entries\\
\\t</dllmap>"
done
# insert the block right before the first general gdiplus map
sed "0,/<dllmap dll=\"gdiplus\"/s||$block\\
&|" "$src" | sed 's/^\\t/\t/' 
