/*
 * Stand-in for kernel32, the Windows system library, which does not exist off Windows.
 * It holds the one call the program makes, GetDriveTypeA, so that the search window can
 * list this machine's drives. Mono loads it as libkernel32.so from the program's folder;
 * the build compiles it with the machine's C compiler.
 */
#include <sys/stat.h>

/* The drive types the program tells apart: 1 no root directory, 3 a fixed drive. */
int GetDriveTypeA(const char *root)
{
    struct stat info;

    if (root != 0 && stat(root, &info) == 0 && S_ISDIR(info.st_mode))
        return 3;
    return 1;
}
