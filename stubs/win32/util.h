/* util.h - part of libwin32.so (stand-in for the Windows API DLLs): small helpers. */
#ifndef W32_UTIL_H
#define W32_UTIL_H
#include <stdint.h>
/* A pointer argument: either a real pointer (ByRef, marshalled by Mono) or a
 * 32-bit address held in a VB Integer (ByVal) whose upper half may be junk.
 * Real user-space pointers that Mono passes never lie below 4 GB with junk above,
 * and our own addresses (w32_lowalloc) are below 2 GB. */
static inline void *P(uintptr_t v)
{
#if UINTPTR_MAX > 0xffffffffu
    uint32_t hi = (uint32_t)(v >> 32), lo = (uint32_t)v;
    if (hi == 0xffffffffu) return (void *)(uintptr_t)lo;   /* sign-extended Integer */
    (void)lo;
#endif
    return (void *)v;
}
#endif
