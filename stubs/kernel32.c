/* Stand-in for Windows' kernel32.dll under Mono (mapped by the dllmap in CD-Ejector.exe.config):
   GetWindowsDirectoryA answers the Windows directory from the WINDIR setting, as Windows does:
   the text and its length, or, when it does not fit the buffer, the length it needs and nothing
   copied. */
#include <stdlib.h>
#include <string.h>

int GetWindowsDirectoryA(char *buffer, int size)
{
    const char *dir = getenv("WINDIR");
    int length;
    if (dir == NULL)
        return 0;
    length = (int)strlen(dir);
    if (length + 1 > size)
        return length + 1;
    memcpy(buffer, dir, length + 1);
    return length;
}
