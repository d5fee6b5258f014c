/*
 * Stand-in for the five gdi32 functions that decl.vb declares (CreatePen, SelectObject, LineTo,
 * DeleteObject, MoveToEx), for Mono on Linux where gdi32 is a Windows DLL. It is not GDI: it keeps
 * pens, the selected pen and the current position, and hands the drawing on to libgdiplus. Under
 * Mono the HDC from Graphics.GetHdc is the GpGraphics pointer of that Graphics.
 * Built by stubs/gdi32.targets into libgdi32.so; ArtLinesComp.dll.config maps gdi32 to it.
 */
#include <stdlib.h>

typedef struct GpGraphics GpGraphics;
typedef struct GpPen GpPen;
int GdipCreatePen1(unsigned int argb, float width, int unit, GpPen **pen);
int GdipSetPenStartCap(GpPen *pen, int cap);
int GdipSetPenEndCap(GpPen *pen, int cap);
int GdipDeletePen(GpPen *pen);
int GdipDrawLineI(GpGraphics *graphics, GpPen *pen, int x1, int y1, int x2, int y2);
int GdipGetDC(GpGraphics *graphics, void **hdc);
int GdipReleaseDC(GpGraphics *graphics, void *hdc);

#define UNIT_PIXEL 2
#define LINE_CAP_ROUND 2

typedef struct { int used, width, color; } pen;
typedef struct dc { void *hdc; int pen, x, y; struct dc *next; } dc;

static pen *pens;
static int npens;
static dc *dcs;

static dc *finddc(void *hdc)
{
    dc *d;
    for (d = dcs; d; d = d->next)
        if (d->hdc == hdc) return d;
    d = calloc(1, sizeof *d);
    d->hdc = hdc;
    d->next = dcs;
    dcs = d;
    return d;
}

/* the pen behind a handle, or NULL where the handle names no live pen */
static pen *findpen(int obj)
{
    return obj >= 1 && obj <= npens && pens[obj - 1].used ? &pens[obj - 1] : NULL;
}

int CreatePen(int style, int width, int color)
{
    int i;
    (void)style;
    for (i = 0; i < npens && pens[i].used; i++) ;
    if (i == npens) {
        pens = realloc(pens, (npens + 1) * sizeof *pens);
        npens++;
    }
    pens[i].used = 1;
    pens[i].width = width;
    pens[i].color = color;
    return i + 1;
}

int DeleteObject(int obj)
{
    pen *p = findpen(obj);
    if (!p) return 0;
    p->used = 0;
    return 1;
}

int SelectObject(void *hdc, int obj)
{
    dc *d = finddc(hdc);
    int old = d->pen;
    d->pen = obj;
    return old;
}

int MoveToEx(void *hdc, int x, int y, int point)
{
    dc *d = finddc(hdc);
    (void)point;
    d->x = x;
    d->y = y;
    return 1;
}

int LineTo(void *hdc, int x, int y)
{
    dc *d = finddc(hdc);
    pen *p = findpen(d->pen);
    GpGraphics *graphics = hdc;
    GpPen *gp;
    unsigned int c;
    int status;
    if (!p) return 0;
    c = (unsigned int)p->color;
    /* COLORREF 0x00BBGGRR to ARGB 0xFFRRGGBB */
    c = 0xFF000000u | ((c & 0xFF) << 16) | (c & 0xFF00) | ((c >> 16) & 0xFF);
    if (GdipCreatePen1(c, (float)p->width, UNIT_PIXEL, &gp) != 0) return 0;
    GdipSetPenStartCap(gp, LINE_CAP_ROUND);
    GdipSetPenEndCap(gp, LINE_CAP_ROUND);
    /* libgdiplus keeps the Graphics busy while its HDC is out */
    GdipReleaseDC(graphics, hdc);
    status = GdipDrawLineI(graphics, gp, d->x, d->y, x, y);
    GdipGetDC(graphics, &hdc);
    GdipDeletePen(gp);
    d->x = x;
    d->y = y;
    return status == 0;
}
