/*
 * Stand-in for the Windows Zip32j DLL, which cannot be had here: a native library,
 * libZip32j.so, with only the two members that frmMain declares. Zip hands the work to
 * Debian's zip (Info-ZIP).
 */
#include <glob.h>
#include <stdlib.h>
#include <string.h>
#include <sys/wait.h>
#include <unistd.h>

/*
 * Takes a command line such as -urq "<archive>" "<folder>\" *: zip's options, the archive, the
 * folder the names are taken from (quoted, ending in a backslash) and the names. Backslashes
 * become slashes; zip runs in that folder with the rest, names expanded there as a shell would.
 * Returns zip's exit status: 0 on success. Nothing is written to szOutPut.
 */
int Zip(int hWnd, char *szCmdLine, char *szOutPut, int dwsize)
{
    char *line = strdup(szCmdLine);
    char *args[64];
    char *folder = NULL;
    char *p = line;
    int count = 0;
    int status = -1;
    pid_t pid;

    for (char *c = line; *c; c++) {
        if (*c == '\\')
            *c = '/';
    }
    args[count++] = "zip";
    while (*p && count < 63) {
        char *word;
        while (*p == ' ')
            p++;
        if (*p == '\0')
            break;
        if (*p == '"') {
            word = ++p;
            p = strchr(p, '"');
        } else {
            word = p;
            p = strchr(p, ' ');
        }
        if (p)
            *p++ = '\0';
        else
            p = word + strlen(word);
        if (word[0] != '\0' && word[strlen(word) - 1] == '/')
            folder = word;
        else
            args[count++] = word;
    }
    args[count] = NULL;

    pid = fork();
    if (pid == 0) {
        glob_t names;
        int first = 1;
        if (folder && chdir(folder) != 0)
            _exit(127);
        /* options and the archive stay as they are; the names after the archive are expanded */
        while (first < count && args[first][0] == '-')
            first++;
        memset(&names, 0, sizeof names);
        names.gl_offs = first + 1;
        for (int i = first + 1; i < count; i++)
            glob(args[i], GLOB_DOOFFS | GLOB_NOCHECK | (i > first + 1 ? GLOB_APPEND : 0), NULL, &names);
        if (names.gl_pathv == NULL)
            execvp("zip", args);
        for (int i = 0; i <= first; i++)
            names.gl_pathv[i] = args[i];
        execvp("zip", names.gl_pathv);
        _exit(127);
    }
    if (pid > 0 && waitpid(pid, &status, 0) == pid && WIFEXITED(status))
        status = WEXITSTATUS(status);
    else
        status = -1;
    free(line);
    return status;
}

/* The stand-in's own version number. */
short ZipGetVersion(void)
{
    return 100;
}
