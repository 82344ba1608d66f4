/* shared.h - part of libwin32.so (stand-in for the Windows API DLLs):
 * process-wide state shared by every loaded copy of the library. */
#ifndef W32_SHARED_H
#define W32_SHARED_H
#include <pthread.h>
#include "win32.h"

typedef struct W32Scroll { int hwnd, bar; int min, max, page, pos, track; struct W32Scroll *next; } W32Scroll;
typedef struct W32Clip { int format; int hmem; struct W32Clip *next; } W32Clip;
typedef struct W32Prop { int hwnd; char *name; int data; struct W32Prop *next; } W32Prop;
typedef struct W32Global { int handle; void *p; size_t size; int locks; } W32Global;

typedef struct W32Shared {
    pthread_mutex_t lock;
    W32Obj *obj; int nobj, capobj, free_hint;
    int stock[20];                      /* GetStockObject handles, made on first use */
    unsigned long next_hint;            /* next low-memory hint (arm64) */
    W32Global *glob; int nglob, capglob;/* GlobalAlloc blocks */
    W32Scroll *scroll;
    W32Clip *clip; int clip_open, clip_owner;
    W32Prop *props;
    char *atoms[1024];                  /* GlobalAddAtom: atom = 0xC000 + index */
    char *formats[256];                 /* RegisterClipboardFormat: 0xC100 + index */
    void **gpfonts; int ngpfonts, capgpfonts;   /* Mono's fonts (GdipCreateFont), for GetObjectA */
} W32Shared;

extern W32Shared *W32G;
#endif
