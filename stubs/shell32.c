/* Stand-in for Windows' shell32.dll, for the launcher's icons under Mono: the file information
   and the system image lists, whose icons come from the comctl32 stand-in. */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

/* The layout of the launcher's Win32.SHFILEINFO as Mono marshals it. */
typedef struct {
    void *hIcon;
    int32_t iIcon;
    int32_t dwAttributes;
    char szDisplayName[260];
    char szTypeName[80];
} SHFILEINFO;

#define SHGFI_ICON 0x100
#define SHGFI_SMALLICON 0x1

extern void *ImageList_Create(int cx, int cy, unsigned flags, int initial, int grow);
extern void *ImageList_GetIcon(void *list, int index, int flags);

/* The system image lists, one of each size for the whole process, made by comctl32 on first use:
   SHIL_LARGE, SHIL_SMALL, SHIL_EXTRALARGE, SHIL_SYSSMALL, SHIL_JUMBO. */
static void *systemList(int which)
{
    static const int sizes[] = {32, 16, 48, 16, 256};
    static void *lists[5];
    if (!lists[which])
        lists[which] = ImageList_Create(sizes[which], sizes[which], 0, 1, 0);
    return lists[which];
}

/* Fails for a path that does not exist, as on Windows; otherwise gives the index of the
   system image list's icon for a folder (1) or a file (0) and, with SHGFI_ICON, a new copy of
   that icon, large or small, which the caller destroys. Backslashes are folder separators.
   A relative path starts from the current folder, so an empty one is that folder. */
intptr_t SHGetFileInfo(const char *path, int attributes, SHFILEINFO *info, int size, int flags)
{
    char *local = strdup(*path ? path : ".");
    struct stat st;
    int found;
    for (char *c = local; *c; c++)
        if (*c == '\\')
            *c = '/';
    found = stat(local, &st) == 0;
    free(local);
    if (!found)
        return 0;
    info->iIcon = S_ISDIR(st.st_mode) ? 1 : 0;
    if (flags & SHGFI_ICON)
        info->hIcon = ImageList_GetIcon(systemList(flags & SHGFI_SMALLICON), info->iIcon, 0);
    return 1;
}

/* Windows exports it by ordinal 727 alone; Mono looks that up as the name "#727". It hands out
   the shared system list, which is not to be destroyed. */
int SHGetImageList(int imageList, const void *riid, void **ppv) __asm__("\"#727\"");
int SHGetImageList(int imageList, const void *riid, void **ppv)
{
    if (imageList < 0 || imageList > 4)
        return (int)0x80070057; /* E_INVALIDARG */
    *ppv = systemList(imageList);
    return 0;
}
