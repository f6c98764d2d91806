/* Stand-in for the sound device in Windows CE's coredll.dll (built as libcoredll.so for Lyd's
 * SpillAv): only sndPlaySound, which answers whether the file is there to play and prints it. */
#include <stdio.h>

int sndPlaySound(const char *file, unsigned int flags)
{
    FILE *f = file ? fopen(file, "rb") : NULL;

    (void)flags;
    if (!f)
        return 0;
    fclose(f);
    printf("sndPlaySound %s\n", file);
    fflush(stdout);
    return 1;
}
