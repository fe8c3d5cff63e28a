/* Stand-in for the three functions of Windows' shell32.dll that Form1 declares,
   which Mono lacks: a drop handle is a DROPFILES block (a 20-byte header whose
   first 32-bit field is the offset of the list of names; each name ends with a
   NUL, and an empty name ends the list). Built into libshell32.so by the build. */
#include <stdlib.h>
#include <string.h>

void DragAcceptFiles(void *hwnd, int accept)
{
}

unsigned int DragQueryFile(char *hdrop, unsigned int index, char *name, unsigned int size)
{
    char *p = hdrop + *(unsigned int *)hdrop;
    unsigned int n = 0, len;

    while (*p && n != index) {
        p += strlen(p) + 1;
        n++;
    }
    if (index == 0xFFFFFFFF)
        return n;
    if (!*p || size == 0)
        return 0;
    len = strlen(p);
    if (len > size - 1)
        len = size - 1;
    memcpy(name, p, len);
    name[len] = 0;
    return len;
}

void DragFinish(void *hdrop)
{
    free(hdrop);
}
