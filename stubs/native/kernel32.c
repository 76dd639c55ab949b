/* Stand-in for the one kernel32 function that the part a calls: GetLongPathNameA.
   Linux has no short (8.3) names, so the long name of an existing path is the path itself. */
#include <string.h>
#include <sys/stat.h>

int GetLongPathNameA(const char *shortPath, char *longPath, int size)
{
    struct stat st;
    int length;
    if (shortPath == NULL || stat(shortPath, &st) != 0)
        return 0;
    length = (int)strlen(shortPath);
    if (longPath == NULL || size <= length)
        return length + 1;
    memcpy(longPath, shortPath, length + 1);
    return length;
}
