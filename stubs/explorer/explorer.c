/* Stand-in for the Windows Explorer that ELNOLIO starts to open its documentation
 * ("explorer <file>", FrmMain.HilfeStarten) and its web page ("explorer <address>"). Like the
 * Explorer it takes the rest of its command line as one file or address, turns the backslashes
 * of a Windows path into slashes and hands it to xdg-open (package xdg-utils), which opens it in
 * the program the desktop associates with it. Built as out/explorer and copied beside every
 * output; Mono finds it in the current directory or on PATH. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

int main(int argc, char **argv)
{
    size_t n = 1;
    for (int i = 1; i < argc; i++)
        n += strlen(argv[i]) + 1;
    char *ziel = calloc(n, 1);
    for (int i = 1; i < argc; i++) {
        if (i > 1)
            strcat(ziel, " ");
        strcat(ziel, argv[i]);
    }
    for (char *c = ziel; *c; c++)
        if (*c == '\\')
            *c = '/';
    execlp("xdg-open", "xdg-open", ziel, (char *)NULL);
    perror("explorer: xdg-open");
    return 1;
}
