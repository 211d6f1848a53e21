/* Stand-in for mpr.dll's WNetAddConnectionA and WNetCancelConnectionA, for Mono on Linux.
 * FileZipper.exe.config maps mpr.dll here. A share is "connected" when its folder, read with
 * backslashes as separators, is reachable on this machine. */
#include <stdio.h>
#include <sys/stat.h>

#define NO_ERROR 0
#define ERROR_BAD_NET_NAME 67

int WNetAddConnectionA(const char *remote, const char *password, const char *local)
{
    char path[4096];
    struct stat st;
    int i;

    (void)password;
    (void)local;
    for (i = 0; remote[i] != '\0' && i < (int)sizeof path - 1; i++)
        path[i] = remote[i] == '\\' ? '/' : remote[i];
    path[i] = '\0';
    return stat(path, &st) == 0 && S_ISDIR(st.st_mode) ? NO_ERROR : ERROR_BAD_NET_NAME;
}

int WNetCancelConnectionA(const char *name, int force)
{
    (void)name;
    (void)force;
    return NO_ERROR;
}
