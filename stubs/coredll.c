/*
 * Stand-in for coredll, the Windows CE system library, built as libcoredll.so beside ValvoDex.exe.
 * Only the entries that the program's jobs call:
 *   SHGetFileInfo   a new blank 16 x 16 icon for every file (a GDI+ image made by libgdiplus,
 *                   which Mono's Icon.FromHandle takes)
 *   DestroyIcon     frees such an icon
 *   SendMessage     a no-op that answers 0
 *   KernelIoControl IOCTL_HAL_GET_DEVICEID: a DEVICE_ID record whose preset ID (10 bytes) and
 *                   platform ID (6 bytes) come from this machine's identity
 *   LocalAlloc, LocalReAlloc, LocalFree  the local heap, over malloc
 */
#include <dlfcn.h>
#include <errno.h>
#include <malloc.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

#define LMEM_ZEROINIT 0x40
#define IOCTL_HAL_GET_DEVICEID 0x01010054
#define ERROR_NOT_SUPPORTED 50
#define ERROR_INSUFFICIENT_BUFFER 122
#define PRESET_BYTES 10
#define PLATFORM_BYTES 6

typedef struct {
    void *hIcon;
    int iIcon;
    int dwAttributes;
} SHFILEINFO;

static void *gdiplus(const char *name)
{
    static void *library;
    if (!library)
        library = dlopen("libgdiplus.so.0", RTLD_LAZY);
    return library ? dlsym(library, name) : NULL;
}

void *SHGetFileInfo(const unsigned short *path, int attributes, SHFILEINFO *info, int size, int flags)
{
    int (*create)(int, int, int, int, void *, void **) =
        (int (*)(int, int, int, int, void *, void **))gdiplus("GdipCreateBitmapFromScan0");
    info->hIcon = NULL;
    if (create)
        create(16, 16, 0, 0x26200A, NULL, &info->hIcon); /* PixelFormat32bppARGB */
    info->iIcon = 0;
    return info->hIcon;
}

int DestroyIcon(void *icon)
{
    int (*dispose)(void *) = (int (*)(void *))gdiplus("GdipDisposeImage");
    return dispose && dispose(icon) == 0;
}

int SendMessage(void *window, int message, int wParam, int lParam)
{
    return 0;
}

/* The machine's identity: /etc/machine-id read as hex, else the host name. */
static void machine_identity(unsigned char *id, int count)
{
    char text[256] = "";
    FILE *file = fopen("/etc/machine-id", "r");
    int i;
    memset(id, 0, count);
    if (file) {
        if (!fgets(text, sizeof text, file))
            text[0] = 0;
        fclose(file);
    }
    if (strlen(text) >= (size_t)count * 2) {
        for (i = 0; i < count; i++)
            sscanf(text + 2 * i, "%2hhx", &id[i]);
        return;
    }
    gethostname(text, sizeof text - 1);
    for (i = 0; text[i]; i++)
        id[i % count] = (unsigned char)(id[i % count] * 31 + text[i]);
}

int KernelIoControl(int code, void *in, int inSize, unsigned char *out, int outSize, int *returned)
{
    uint32_t record[5] = {20 + PRESET_BYTES + PLATFORM_BYTES, 20, PRESET_BYTES, 20 + PRESET_BYTES, PLATFORM_BYTES};
    if (code != IOCTL_HAL_GET_DEVICEID) {
        errno = ERROR_NOT_SUPPORTED;
        return 0;
    }
    if (outSize < (int)record[0]) {
        if (outSize >= 4)
            memcpy(out, record, 4);
        errno = ERROR_INSUFFICIENT_BUFFER;
        return 0;
    }
    memcpy(out, record, sizeof record);
    machine_identity(out + 20, PRESET_BYTES + PLATFORM_BYTES);
    if (returned)
        *returned = record[0];
    return 1;
}

void *LocalAlloc(unsigned int flags, unsigned int bytes)
{
    return (flags & LMEM_ZEROINIT) ? calloc(1, bytes) : malloc(bytes);
}

void *LocalReAlloc(void *memory, unsigned int bytes, unsigned int flags)
{
    size_t old = malloc_usable_size(memory);
    unsigned char *moved = realloc(memory, bytes);
    if (moved && (flags & LMEM_ZEROINIT) && bytes > old)
        memset(moved + old, 0, bytes - old);
    return moved;
}

void *LocalFree(void *memory)
{
    free(memory);
    return NULL;
}
