/* Stand-in for Windows CE's coredll.dll: the system calls that the suite imports, doing their
 * work on this machine. Built by coredll.targets and shipped beside each exe as libcoredll.so,
 * libCoredll.so and libCoreDll.so, the names that the DllImport spellings look for.
 * A process handle is the process id. Device paths come with backslashes. */
#include <errno.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/wait.h>
#include <unistd.h>

struct ProcessInfo { int hProcess, hThread, ProcessID, ThreadID; };

static struct { pid_t pid; int status; } waited[64];
static int waited_count;

static char *device_path(const char *path)
{
    char *p = strdup(path), *c;
    for (c = p; *c; c++)
        if (*c == '\\') *c = '/';
    return p;
}

/* Starts the device program with its command line, split as Windows splits it (double quotes
 * group words); a program built for .NET runs under mono. */
int CreateProcess(const char *imageName, const char *cmdLine, void *pa, void *ta, int inherit, int flags,
                  void *env, void *dir, void *si, struct ProcessInfo *pi)
{
    char *image = device_path(imageName), *line = strdup(cmdLine ? cmdLine : ""), *argv[64], *c = line, *w;
    char magic[2] = {0};
    int argc = 0;
    FILE *f = fopen(image, "rb");
    pid_t pid;

    if (!f || access(image, X_OK) != 0) {
        if (f) fclose(f);
        free(image); free(line);
        errno = ENOENT;
        return 0;
    }
    fread(magic, 1, 2, f);
    fclose(f);
    if (magic[0] == 'M' && magic[1] == 'Z')
        argv[argc++] = "mono";
    argv[argc++] = image;
    while (*c && argc < 63) {
        while (*c == ' ' || *c == '\t') c++;
        if (!*c) break;
        argv[argc++] = w = c;
        for (int quoted = 0; *c && (quoted || (*c != ' ' && *c != '\t')); c++)
            if (*c == '"') quoted = !quoted;
            else *w++ = *c;
        if (*c) c++;
        *w = 0;
    }
    argv[argc] = NULL;

    pid = fork();
    if (pid == 0) {
        execvp(argv[0], argv);
        _exit(127);
    }
    free(image); free(line);
    if (pid < 0) return 0;
    pi->hProcess = pi->hThread = pi->ProcessID = pi->ThreadID = pid;
    return 1;
}

/* Waits until the process ends and keeps its exit code. */
int WaitForSingleObject(intptr_t handle, int wait)
{
    int status;
    if (waitpid((pid_t)handle, &status, 0) != (pid_t)handle) return -1;
    waited[waited_count % 64].pid = (pid_t)handle;
    waited[waited_count++ % 64].status = status;
    return 0;
}

int GetExitCodeProcess(intptr_t handle, int *exitcode)
{
    for (int i = 0; i < 64; i++)
        if (waited[i].pid == (pid_t)handle) {
            *exitcode = WIFEXITED(waited[i].status) ? WEXITSTATUS(waited[i].status) : 1;
            return 1;
        }
    return 0;
}

int CloseHandle(intptr_t handle) { return 1; }

int GetLastError(void) { return errno; }

/* No window of the device's is open here. */
int FindWindow(const char *className, const char *windowName) { return 0; }
