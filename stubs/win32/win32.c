/*
 * Stand-in for the Windows user32 and gdi32 entry points that PelroRo calls, for running it under
 * Mono where no Windows DLLs exist. PelroRo.dll.config maps both DLL names to this library.
 * Device contexts are small records; window long values are kept per window and index. There is no
 * layered-window compositor here, so UpdateLayeredWindow and the show and z-order calls accept
 * their arguments and report success without drawing anything. Under Mono, Bitmap.GetHbitmap hands
 * out a new libgdiplus image, so DeleteObject frees it with GdipDisposeImage.
 */
#include <stdint.h>
#include <stdlib.h>

typedef struct dc { void *selected; } dc;

typedef struct wlong { intptr_t hwnd; int32_t index; int32_t value; struct wlong *next; } wlong;
static wlong *wlongs;

void *GetDC(intptr_t hwnd) { return calloc(1, sizeof(dc)); }
int32_t ReleaseDC(intptr_t hwnd, dc *hdc) { free(hdc); return 1; }
void *CreateCompatibleDC(dc *hdc) { return calloc(1, sizeof(dc)); }
int32_t DeleteDC(dc *hdc) { free(hdc); return 1; }
int32_t GdipDisposeImage(void *image);
int32_t DeleteObject(void *obj) { return obj != NULL && GdipDisposeImage(obj) == 0; }

void *SelectObject(dc *hdc, void *obj)
{
    void *old;
    if (hdc == NULL) return NULL;
    old = hdc->selected;
    hdc->selected = obj;
    return old;
}

static wlong *find(intptr_t hwnd, int32_t index)
{
    wlong *w;
    for (w = wlongs; w != NULL; w = w->next)
        if (w->hwnd == hwnd && w->index == index) return w;
    w = calloc(1, sizeof(wlong));
    w->hwnd = hwnd;
    w->index = index;
    w->next = wlongs;
    wlongs = w;
    return w;
}

int32_t GetWindowLongA(intptr_t hwnd, int32_t index) { return find(hwnd, index)->value; }

int32_t SetWindowLongA(intptr_t hwnd, int32_t index, int32_t value)
{
    wlong *w = find(hwnd, index);
    int32_t old = w->value;
    w->value = value;
    return old;
}

int32_t UpdateLayeredWindow(intptr_t hwnd, void *dst, void *pt, void *size, void *src, void *srcpt,
                            int32_t key, void *blend, int32_t flags) { return 1; }
int32_t ShowWindow(intptr_t hwnd, int32_t cmd) { return 1; }
intptr_t GetWindow(intptr_t hwnd, int32_t cmd) { return 0; }
int32_t SetWindowPos(intptr_t hwnd, intptr_t after, int32_t x, int32_t y, int32_t cx, int32_t cy,
                     uint32_t flags) { return 1; }
