/* Stand-in for the image lists of Windows' comctl32.dll, for the launcher's icons under Mono.
   An image list hands out a plain placeholder icon of its size, whatever the index: a bitmap made
   by libgdiplus, which libgdiplus takes as an HICON, and which DestroyIcon (user32) frees. */
#include <stdint.h>
#include <stdlib.h>

#define PIXEL_FORMAT_32BPP_ARGB 0x26200A

typedef struct {
    int cx, cy;
} ImageList;

extern int GdipCreateBitmapFromScan0(int width, int height, int stride, int format,
                                     uint8_t *scan0, void **bitmap);
extern int GdipGetImageGraphicsContext(void *image, void **graphics);
extern int GdipGraphicsClear(void *graphics, uint32_t color);
extern int GdipDeleteGraphics(void *graphics);

ImageList *ImageList_Create(int cx, int cy, unsigned flags, int initial, int grow)
{
    ImageList *list = malloc(sizeof *list);
    list->cx = cx;
    list->cy = cy;
    return list;
}

void *ImageList_GetIcon(ImageList *list, int index, int flags)
{
    /* With no pixels given, the bitmap holds its own, freed with it. */
    void *bitmap = 0, *graphics = 0;
    GdipCreateBitmapFromScan0(list->cx, list->cy, 0, PIXEL_FORMAT_32BPP_ARGB, 0, &bitmap);
    GdipGetImageGraphicsContext(bitmap, &graphics);
    GdipGraphicsClear(graphics, 0xFF4682B4);
    GdipDeleteGraphics(graphics);
    return bitmap;
}

int ImageList_Destroy(ImageList *list)
{
    free(list);
    return 1;
}
