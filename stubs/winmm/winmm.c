/* Stand-in for winmm.dll's mciSendStringA (the CD drive's MCI), built as libwinmm.so beside
 * vellaRel.exe: these machines have no MCI and no CD tray to move. It records the MCI command it
 * receives on its output and, where the environment variable STUB_LOG names a file, in that
 * file, and answers success (0). */
#include <stdio.h>
#include <stdlib.h>

int mciSendStringA(const char *command, char **returnString, int returnLength, int callback)
{
    const char *log = getenv("STUB_LOG");
    FILE *f = log ? fopen(log, "a") : NULL;
    (void)returnString; (void)returnLength; (void)callback;
    printf("mciSendStringA %s\n", command);
    fflush(stdout);
    if (f) {
        fprintf(f, "mciSendStringA %s\n", command);
        fclose(f);
    }
    return 0;
}
