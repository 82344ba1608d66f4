/* handle.c - part of libwin32.so, the stand-in for the Windows API DLLs:
 * the process-wide handle table of GDI objects (gdi32's object handles) and
 * the shared state. If the library is loaded twice in one process (once by the
 * program's dllmap, once by the MONO_CONFIG gdiplus redirect under another
 * path), both copies use the state of the first, found through an environment
 * variable that holds its address. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>
#include <pthread.h>
#include "win32.h"
#include "shared.h"

W32Shared *W32G;

__attribute__((constructor)) static void w32_init_shared(void)
{
    char name[64], val[64];
    snprintf(name, sizeof name, "LIBWIN32_SHARED_%d", (int)getpid());
    const char *v = getenv(name);
    if (v) {
        void *p = NULL;
        if (sscanf(v, "%p", &p) == 1 && p) { W32G = p; return; }
    }
    W32G = calloc(1, sizeof(W32Shared));
    pthread_mutexattr_t a;
    pthread_mutexattr_init(&a);
    pthread_mutexattr_settype(&a, PTHREAD_MUTEX_RECURSIVE);
    pthread_mutex_init(&W32G->lock, &a);
    W32G->next_hint = 0x20000000UL;
    snprintf(val, sizeof val, "%p", (void *)W32G);
    setenv(name, val, 1);
}

#define HBASE 0x1000

int w32_alloc(int type, void *p)
{
    W32Shared *g = W32G;
    pthread_mutex_lock(&g->lock);
    int i;
    /* reuse free slots after the table has grown a bit, else append */
    if (g->nobj >= g->capobj) {
        int start = g->free_hint;
        for (i = start; i < g->nobj; i++) if (!g->obj[i].type) break;
        if (i < g->nobj) { g->free_hint = i + 1; goto found; }
        g->free_hint = 0;
        for (i = 0; i < start && i < g->nobj; i++) if (!g->obj[i].type) goto found;
        g->capobj = g->capobj ? g->capobj * 2 : 4096;
        g->obj = realloc(g->obj, g->capobj * sizeof(W32Obj));
        memset(g->obj + g->nobj, 0, (g->capobj - g->nobj) * sizeof(W32Obj));
    }
    i = g->nobj++;
found:
    g->obj[i].type = type;
    g->obj[i].p = p;
    pthread_mutex_unlock(&g->lock);
    return HBASE + i;
}

static W32Obj *slot(int h)
{
    int i = h - HBASE;
    if (i < 0 || i >= W32G->nobj) return NULL;
    return &W32G->obj[i];
}

int w32_type(int h)
{
    W32Obj *o = slot(h);
    return o ? o->type : 0;
}

static int is_dc_type(int t)
{
    return t == W32_DC || t == W32_MEMDC || t == W32_METADC || t == W32_ENHMETADC;
}

void *w32_get(int h, int type)
{
    W32Obj *o = slot(h);
    if (!o || !o->type) return NULL;
    if (o->type == type) return o->p;
    if (type == W32_DC && is_dc_type(o->type)) return o->p;
    if (type == W32_PEN && o->type == W32_EXTPEN) return o->p;
    return NULL;
}

W32DC *w32_dc(int hdc) { return w32_get(hdc, W32_DC); }

void w32_free_handle(int h)
{
    W32Obj *o = slot(h);
    if (o) { o->type = 0; o->p = NULL; }
}
