/* Stand-in for the Windows gdi32.dll as declared Lib "GDI32" (built as libGDI32.so, found by Mono beside the
 * program; the lower-case "gdi32" stays Mono's libgdiplus). It draws nothing: the host editor draws the page.
 * Device contexts: CreateDCA / CreateDCW give a printer DC whatever they are asked; GetDeviceCaps answers
 * 0x0D0C0001 (what libuser32's GetDC gives) as the screen - 96 dpi, 1920 x 1080, 32 bits - any other non-zero
 * handle as one printer: A4 at 600 dpi, 4960 x 7016 pixels, 100 pixels unprintable on each side, 24 bits.
 * Handle 0, and an index not listed below, give 0.
 * CreateEnhMetaFileW writes a blank metafile (header and end record) to the named file at once ("\" in the
 * name is read as "/") and gives a DC that answers as the printer; CloseEnhMetaFile gives a metafile handle,
 * GetEnhMetaFileW one for an existing file (0 when there is none). PlayEnhMetaFile, DeleteEnhMetaFile, SetMapMode
 * (gives MM_TEXT), Set{Viewport,Window}{Org,Ext}Ex and CancelDC only answer success for a non-zero handle; the
 * old point/size is not written back (the callers pass a 4-byte Integer for it). */
#include <iconv.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

#define SCREEN_DC 0x0D0C0001

typedef struct { int left, top, right, bottom; } RECT;

static int next_dc = 0x0D0C1000, next_emf = 0x0E0F0000;

int CreateDCA(const char *driver, const char *device, const char *output, const void *init)
{
    (void)driver, (void)device, (void)output, (void)init;
    return next_dc++;
}

int CreateDCW(const uint16_t *driver, const uint16_t *device, const uint16_t *output, const void *init)
{
    (void)driver, (void)device, (void)output, (void)init;
    return next_dc++;
}

int DeleteDC(int hdc) { return hdc != 0; }

int GetDeviceCaps(int hdc, int index)
{
    /* HORZSIZE 4, VERTSIZE 6 (mm), HORZRES 8, VERTRES 10, BITSPIXEL 12, LOGPIXELSX 88, LOGPIXELSY 90,
       PHYSICALWIDTH 110, PHYSICALHEIGHT 111, PHYSICALOFFSETX 112, PHYSICALOFFSETY 113 */
    static const int idx[] = { 4, 6, 8, 10, 12, 88, 90, 110, 111, 112, 113 };
    static const int printer[] = { 201, 288, 4760, 6816, 24, 600, 600, 4960, 7016, 100, 100 };
    static const int screen[] = { 508, 286, 1920, 1080, 32, 96, 96, 0, 0, 0, 0 };
    unsigned i;
    for (i = 0; hdc && i < sizeof idx / sizeof idx[0]; i++)
        if (idx[i] == index) return hdc == SCREEN_DC ? screen[i] : printer[i];
    return 0;
}

static char *path_of(const uint16_t *s)
{
    size_t n = 0, ol;
    char *out, *ip = (char *)s, *op, *c;
    iconv_t cd;
    if (!s) return NULL;
    while (s[n]) n++;
    n *= 2;
    out = op = calloc(n * 2 + 1, 1);
    ol = n * 2;
    cd = iconv_open("UTF-8", "UTF-16LE");
    iconv(cd, &ip, &n, &op, &ol);
    iconv_close(cd);
    for (c = out; *c; c++) if (*c == '\\') *c = '/';
    return out;
}

/* lpRect: the picture's frame in 0.01 mm (the page when NULL); a NULL file name makes a metafile in memory. */
int CreateEnhMetaFileW(int hdcRef, const uint16_t *file, const RECT *rect, const uint16_t *desc)
{
    RECT r = rect ? *rect : (RECT){ 0, 0, 21000, 29700 };
    int32_t emf[32] = { 1, 108, 0, 0, -1, -1, r.left, r.top, r.right, r.bottom, 0x464D4520, 0x10000, 128, 2, 1,
                        0, 0, 0, 4960, 7016, 210, 297, 0, 0, 0, 210000, 297000,
                        14, 20, 0, 16, 20 };   /* EMR_HEADER, then EMR_EOF */
    char *path = path_of(file);
    FILE *f = path ? fopen(path, "wb") : NULL;
    int ok = !path || (f && fwrite(emf, sizeof emf, 1, f) == 1);
    (void)hdcRef, (void)desc;
    if (f && fclose(f)) ok = 0;
    free(path);
    return ok ? next_emf++ : 0;
}

int CloseEnhMetaFile(int hdc) { return hdc ? next_emf++ : 0; }

int GetEnhMetaFileW(const uint16_t *file)
{
    char *path = path_of(file);
    int h = path && access(path, R_OK) == 0 ? next_emf++ : 0;
    free(path);
    return h;
}

int PlayEnhMetaFile(int hdc, int hemf, const RECT *rect) { (void)rect; return hdc && hemf; }
int DeleteEnhMetaFile(int hemf) { return hemf != 0; }
int SetMapMode(int hdc, int mode) { (void)mode; return hdc ? 1 : 0; }
int SetViewportOrgEx(int hdc, int x, int y, void *old) { (void)x, (void)y, (void)old; return hdc != 0; }
int SetViewportExtEx(int hdc, int x, int y, void *old) { (void)x, (void)y, (void)old; return hdc != 0; }
int SetWindowOrgEx(int hdc, int x, int y, void *old) { (void)x, (void)y, (void)old; return hdc != 0; }
int SetWindowExtEx(int hdc, int x, int y, void *old) { (void)x, (void)y, (void)old; return hdc != 0; }
/* Declared with ByVal hDC As Long (64 bits). */
int CancelDC(int64_t hdc) { return hdc != 0; }
