/* Stand-in for the icon calls of shell32.dll (Windows), used by clsTreeFolder under Mono.
 * Icons are blank 16x16 placeholders: under Mono an HICON is a libgdiplus bitmap. */
#include <string.h>

#define SHGFI_ICON 0x100

typedef struct {
    void *hIcon;
    int iIcon;
    int dwAttributes;
    char szDisplayName[260];
    char szTypeName[80];
} SHFILEINFO;

extern int GdipCreateBitmapFromScan0(int width, int height, int stride, int format, void *scan0,
                                     void **bitmap);

static void *blank_icon(void)
{
    void *bitmap = NULL;
    GdipCreateBitmapFromScan0(16, 16, 0, 0x26200A /* 32bpp ARGB */, NULL, &bitmap);
    return bitmap;
}

void *SHGetFileInfo(const char *path, int attributes, SHFILEINFO *info, int size, int flags)
{
    memset(info, 0, sizeof *info);
    strncpy(info->szDisplayName, path, sizeof info->szDisplayName - 1);
    if (flags & SHGFI_ICON) info->hIcon = blank_icon();
    return (void *)1;
}

int ExtractIconExA(const char *file, int index, void **large, void **small, int count)
{
    if (large) *large = blank_icon();
    if (small) *small = blank_icon();
    return 1;
}
