/* Plain stand-in for the Windows shell's ShellExecuteA, as TrayFolder calls it to open a
   folder: there is no shell to open it in, so it prints the verb and the path on standard output
   and answers as the shell does, above 32 where the path exists and 2 (file not found) where not. */
#include <stdio.h>
#include <sys/stat.h>

int ShellExecuteA(int hwnd, const char *operation, const char *file, const char *parameters,
                  const char *directory, int showCommand)
{
    struct stat st;
    printf("ShellExecute %s %s\n", operation ? operation : "open", file ? file : "");
    fflush(stdout);
    return (file != NULL && stat(file, &st) == 0) ? 42 : 2;
}
