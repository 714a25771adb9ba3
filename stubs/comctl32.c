/* Stand-in for the image lists of Windows' comctl32.dll, for the launcher's icons under Mono.
   An image list hands out a plain placeholder icon of its size, whatever the index: a bitmap made
   by libgdiplus, which libgdiplus takes as an HICON. */
#include <stdint.h>
#include <stdlib.h>

#define PIXEL_FORMAT_32BPP_ARGB 0x26200A

typedef struct {
    int cx, cy;
} ImageList;

extern int GdipCreateBitmapFromScan0(int width, int height, int stride, int format,
                                     uint8_t *scan0, void **bitmap);

ImageList *ImageList_Create(int cx, int cy, unsigned flags, int initial, int grow)
{
    ImageList *list = malloc(sizeof *list);
    list->cx = cx;
    list->cy = cy;
    return list;
}

void *ImageList_GetIcon(ImageList *list, int index, int flags)
{
    /* The bitmap draws from these pixels for as long as it lives, so they are never freed. */
    uint32_t *pixels = malloc(sizeof *pixels * list->cx * list->cy);
    void *bitmap = 0;
    for (int i = 0; i < list->cx * list->cy; i++)
        pixels[i] = 0xFF4682B4;
    GdipCreateBitmapFromScan0(list->cx, list->cy, list->cx * 4, PIXEL_FORMAT_32BPP_ARGB,
                              (uint8_t *)pixels, &bitmap);
    return bitmap;
}

int ImageList_Destroy(ImageList *list)
{
    free(list);
    return 1;
}
