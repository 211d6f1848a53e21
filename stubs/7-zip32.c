/* Stand-in for 7-zip32.dll, built as a shared library of that name in the program's folder, with
 * the exports that SevenZip.Load looks up. The archive work is handed to Debian's 7z. */
#define _GNU_SOURCE
#include <errno.h>
#include <fcntl.h>
#include <fnmatch.h>
#include <spawn.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/wait.h>
#include <unistd.h>

extern char **environ;

/* The record laid out by INDIVIDUALINFO in SevenZip.vb. */
typedef struct {
    int dwOriginalSize, dwCompressedSize, dwCRC, uFlag, uOSType;
    short wRatio, wDate, wTime;
    char szFileName[513], dummy1[3], szAttribute[8], szMode[8];
} INDIVIDUALINFO;

/* An open archive: 7z's technical listing of its entries, and where FindNext goes on. */
typedef struct {
    char *listing, *next, wild[513];
} ARCHIVE;

#define MAX_ARCHIVES 64
static ARCHIVE *archives[MAX_ARCHIVES];
static int running;

/* Runs 7z with argv, standard input from /dev/null; returns its exit code and, in *text, all that
 * it printed (to be freed). */
static int run7z(char **argv, char **text)
{
    posix_spawn_file_actions_t actions;
    size_t length = 0, capacity = 4096;
    int pipefd[2], status = 255;
    ssize_t n;
    pid_t pid;

    *text = malloc(capacity);
    if (pipe(pipefd) != 0) {
        **text = '\0';
        return status;
    }
    posix_spawn_file_actions_init(&actions);
    posix_spawn_file_actions_addopen(&actions, 0, "/dev/null", O_RDONLY, 0);
    posix_spawn_file_actions_adddup2(&actions, pipefd[1], 1);
    posix_spawn_file_actions_adddup2(&actions, pipefd[1], 2);
    posix_spawn_file_actions_addclose(&actions, pipefd[0]);
    posix_spawn_file_actions_addclose(&actions, pipefd[1]);
    running = 1;
    if (posix_spawnp(&pid, "7z", &actions, NULL, argv, environ) == 0) {
        close(pipefd[1]);
        while ((n = read(pipefd[0], *text + length, capacity - length - 1)) != 0) {
            if (n < 0 && errno != EINTR)
                break;
            if (n > 0 && (length += n) == capacity - 1)
                *text = realloc(*text, capacity *= 2);
        }
        while (waitpid(pid, &status, 0) < 0 && errno == EINTR)
            ;
        status = WIFEXITED(status) ? WEXITSTATUS(status) : 255;
    } else {
        close(pipefd[1]);
    }
    (*text)[length] = '\0';
    close(pipefd[0]);
    posix_spawn_file_actions_destroy(&actions);
    running = 0;
    return status;
}

/* The error code of 7-zip32.dll's table for what 7z reported. */
static int error_code(int status, const char *text)
{
    if (status == 0)
        return 0;
    if (strstr(text, "Wrong password"))
        return 0x800A;
    if (strstr(text, "Can not open the file as archive") || strstr(text, "Is not archive"))
        return 0x8019;
    if (strstr(text, "CRC Failed") || strstr(text, "Data Error"))
        return 0x800C;
    switch (status) {
    case 7: return 0x801C;
    case 8: return 0x801E;
    case 255: return 0x8020;
    default: return 0x800D;
    }
}

/* Reads a Windows path as Windows does, with backslashes as folder separators; changes it in place. */
static char *slashes(char *path)
{
    for (char *c = path; *c != '\0'; c++)
        if (*c == '\\')
            *c = '/';
    return path;
}

/* Runs a command line of 7-zip32.dll's: split as Windows splits a program's arguments (white space
 * separates; double quotes group and are removed), without the DLL's own -hide switch. Paths (the
 * words that are not switches, and the value of -o) are read with slashes(); passwords are not. */
int SevenZip(void *hwnd, const char *cmdline, char *output, int size)
{
    size_t n = strlen(cmdline);
    char *words = malloc(n + 1), *w = words, **argv = malloc((n + 2) * sizeof *argv), *text;
    int argc = 1, inword = 0, quoted = 0, status;

    (void)hwnd;
    argv[0] = "7z";
    for (; *cmdline != '\0'; cmdline++) {
        if (!quoted && (*cmdline == ' ' || *cmdline == '\t')) {
            if (inword)
                *w++ = '\0';
            inword = 0;
            continue;
        }
        if (!inword)
            argv[argc++] = w;
        inword = 1;
        if (*cmdline == '"')
            quoted = !quoted;
        else
            *w++ = *cmdline;
    }
    *w = '\0';
    for (int i = n = 1; i < argc; i++) {
        if (argv[i][0] != '-' || strncmp(argv[i], "-o", 2) == 0)
            slashes(argv[i]);
        if (strcmp(argv[i], "-hide") != 0)
            argv[n++] = argv[i];
    }
    argv[n] = NULL;
    status = run7z(argv, &text);
    if (output != NULL && size > 0)
        snprintf(output, size, "%s", text);
    status = error_code(status, text);
    free(text);
    free(argv);
    free(words);
    return status;
}

int SevenZipGetRunning(void)
{
    return running;
}

void *SevenZipOpenArchive(void *hwnd, const char *file, int mode)
{
    char *path = slashes(strdup(file)), *argv[] = {"7z", "l", "-slt", path, NULL}, *text, *entries;
    ARCHIVE *archive;

    (void)hwnd;
    (void)mode;
    for (int i = 0; i < MAX_ARCHIVES; i++) {
        if (archives[i] != NULL)
            continue;
        if (run7z(argv, &text) != 0 || (entries = strstr(text, "\n----------\n")) == NULL) {
            free(text);
            break;
        }
        archive = archives[i] = calloc(1, sizeof *archive);
        archive->listing = text;
        archive->next = entries;
        free(path);
        return (void *)(long)(i + 1);
    }
    free(path);
    return NULL;
}

static ARCHIVE *find_archive(void *handle)
{
    long i = (long)handle - 1;
    return i >= 0 && i < MAX_ARCHIVES ? archives[i] : NULL;
}

int SevenZipCloseArchive(void *handle)
{
    ARCHIVE *archive = find_archive(handle);

    if (archive == NULL)
        return -1;
    archives[(long)handle - 1] = NULL;
    free(archive->listing);
    free(archive);
    return 0;
}

/* Fills info from the next entry that matches the wildcard: 0 while one is found, -1 after. */
int SevenZipFindNext(void *handle, INDIVIDUALINFO *info)
{
    ARCHIVE *archive = find_archive(handle);
    char *line, *end;

    if (archive == NULL)
        return -1;
    while ((line = strstr(archive->next, "\nPath = ")) != NULL) {
        memset(info, 0, sizeof *info);
        for (line++; *line != '\n' && *line != '\0'; line = end + 1) {
            if ((end = strchr(line, '\n')) == NULL)
                end = line + strlen(line);
            if (strncmp(line, "Path = ", 7) == 0)
                snprintf(info->szFileName, sizeof info->szFileName, "%.*s", (int)(end - line - 7), line + 7);
            else if (strncmp(line, "Size = ", 7) == 0)
                info->dwOriginalSize = (int)strtoul(line + 7, NULL, 10);
            else if (strncmp(line, "Packed Size = ", 14) == 0)
                info->dwCompressedSize = (int)strtoul(line + 14, NULL, 10);
            else if (strncmp(line, "CRC = ", 6) == 0)
                info->dwCRC = (int)strtoul(line + 6, NULL, 16);
            if (*end == '\0')
                break;
        }
        archive->next = line;
        if (fnmatch(archive->wild, info->szFileName, 0) == 0)
            return 0;
    }
    archive->next = archive->listing + strlen(archive->listing);
    return -1;
}

int SevenZipFindFirst(void *handle, const char *wild, INDIVIDUALINFO *info)
{
    ARCHIVE *archive = find_archive(handle);

    if (archive == NULL)
        return -1;
    snprintf(archive->wild, sizeof archive->wild, "%s", wild);
    archive->next = strstr(archive->listing, "\n----------\n");
    return SevenZipFindNext(handle, info);
}
