/* Stand-in for shell32.dll and user32.dll (stub), which Windows alone has. The build compiles it
 * into libshell32.so and libuser32.so, the names Mono tries for "shell32.dll" and "user32.dll".
 * It holds the calls of XL.Tools.W32.PInvoke: the system image list is one handle, and each file
 * extension gets one stable icon index in it. */
#include <ctype.h>
#include <stdint.h>
#include <string.h>

#define SHGFI_SYSICONINDEX 0x4000
#define E_NOTIMPL ((int)0x80004001)

typedef struct {
    void *hIcon;
    int iIcon;
    unsigned int dwAttributes;
    char szDisplayName[260];
    char szTypeName[80];
} SHFILEINFO;

static char system_image_list;

void *SHGetFileInfo(const char *path, unsigned int attributes, SHFILEINFO *info, unsigned int size, unsigned int flags)
{
    const char *extension = strrchr(path, '.');
    uint32_t hash = 2166136261u;

    memset(info, 0, size < sizeof *info ? size : sizeof *info);
    if (!(flags & SHGFI_SYSICONINDEX))
        return 0;
    /* A path without a dot, or with one only in a folder name, has no extension. */
    if (extension == NULL || strpbrk(extension, "/\\") != NULL)
        extension = "";
    for (; *extension; extension++)
        hash = (hash ^ (unsigned char)tolower((unsigned char)*extension)) * 16777619u;
    info->iIcon = (int)(hash % 1000) + 1;
    return &system_image_list;
}

int SHGetSpecialFolderLocation(void *owner, unsigned int folder, void **idList)
{
    return E_NOTIMPL;
}

intptr_t SendMessage(void *window, unsigned int message, intptr_t wParam, intptr_t lParam)
{
    return 0;
}
