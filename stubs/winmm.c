/* Stand-in for Windows' winmm.dll under Mono (mapped by the dllmap in CD-Ejector.exe.config), the
   CD tray device: mciSendStringA appends each MCI command it gets to the file that the STUB_LOG
   setting names, and answers 0 (success). */
#include <stdio.h>
#include <stdlib.h>

unsigned int mciSendStringA(const char *command, char *returnString, unsigned int returnLength, void *callback)
{
    const char *log = getenv("STUB_LOG");
    FILE *file;
    if (log != NULL && (file = fopen(log, "a")) != NULL) {
        fprintf(file, "%s\n", command);
        fclose(file);
    }
    return 0;
}
