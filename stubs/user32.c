/* Stand-in for Windows' USER32 SendMessageA, built off Windows as libUSER32.so beside the
 * program.  It is not the RichEdit renderer: for EM_FORMATRANGE it draws nothing and reports
 * the whole requested range as laid out, so that ProcessText.Print's paging comes to an end.
 * Every other message answers 0. */
#include <stdint.h>

#define EM_FORMATRANGE (0x400 + 57)

typedef struct { int32_t left, top, right, bottom; } RECT;
typedef struct { int32_t cpMin, cpMax; } CHARRANGE;
typedef struct { void *hdc, *hdcTarget; RECT rc, rcPage; CHARRANGE chrg; } FORMATRANGE;

intptr_t SendMessageA(void *hwnd, int32_t msg, intptr_t wp, intptr_t lp)
{
    if (msg == EM_FORMATRANGE && lp != 0)
        return ((FORMATRANGE *)lp)->chrg.cpMax;
    return 0;
}
