/*
 * Stands in for shell32.dll: SHGetFileInfoW, the one member the program calls. This machine has
 * no shell icons or file type names, so it finds none and returns 0; the program then shows its
 * own unknown-file icon.
 */
#include <stdint.h>

uintptr_t SHGetFileInfoW(const void *path, int attributes, void *info, int size, int flags)
{
    return 0;
}
