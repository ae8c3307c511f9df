/* Stand-in for Windows CE's coredll.dll, and for the connection manager of its cellcore.dll: the
 * system calls that the suite imports, doing their work on this machine. Built by coredll.targets
 * and shipped beside each exe as libcoredll.so, libCoredll.so, libCoreDll.so (the names that the
 * DllImport spellings look for) and libcellcore.so. A process handle is the process id. Device
 * paths come with backslashes; what the device would sound or do to itself goes to its log. */
#include <errno.h>
#include <fcntl.h>
#include <sys/file.h>
#include <sys/utsname.h>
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
 * group words); a program built for .NET runs under mono, executable or not, as any .exe does on
 * the device. */
int CreateProcess(const char *imageName, const char *cmdLine, void *pa, void *ta, int inherit, int flags,
                  void *env, void *dir, void *si, struct ProcessInfo *pi)
{
    char *image = device_path(imageName), *line = strdup(cmdLine ? cmdLine : ""), *argv[64], *c = line, *w;
    char magic[2] = {0};
    int argc = 0, managed;
    FILE *f = fopen(image, "rb");
    pid_t pid;

    if (f) {
        fread(magic, 1, 2, f);
        fclose(f);
    }
    managed = magic[0] == 'M' && magic[1] == 'Z';
    if (!f || (!managed && access(image, X_OK) != 0)) {
        free(image); free(line);
        errno = ENOENT;
        return 0;
    }
    if (managed)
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
intptr_t FindWindow(const char *className, const char *windowName) { return 0; }

int SetForegroundWindow(intptr_t window) { return 1; }

int SetWindowPos(intptr_t window, int after, int x, int y, int cx, int cy, int flags) { return 1; }

void keybd_event(unsigned char key, unsigned char scan, int flags, int extra) { }

static void device_log(const char *what, const char *detail)
{
    FILE *log = fopen("/var/log/device.log", "a");
    if (log) {
        fprintf(log, "%s %s\n", what, detail);
        fclose(log);
    }
}

int PlaySound(const char *sound, intptr_t module, int flags)
{
    device_log("PlaySound", sound);
    return 1;
}

int KernelIoControl(int code, void *in, int inSize, void *out, int outSize, int *returned)
{
    char detail[16];
    snprintf(detail, sizeof detail, "0x%x", code);
    device_log("KernelIoControl", detail);
    return 1;
}

/* A named mutex held across processes: a lock on a file named after it. A second creator of the
 * name gets the handle with ERROR_ALREADY_EXISTS (183) as its last error. The programs that the
 * holder starts do not inherit the lock. */
intptr_t CreateMutex(void *attributes, int initialOwner, const char *name)
{
    char path[512];
    int fd;
    snprintf(path, sizeof path, "/tmp/coredll-mutex-%s", name);
    fd = open(path, O_CREAT | O_RDWR | O_CLOEXEC, 0666);
    if (fd < 0) return 0;
    errno = flock(fd, LOCK_EX | LOCK_NB) == 0 ? 0 : 183;
    return fd + 1;
}

int ReleaseMutex(intptr_t mutex) { return flock((int)mutex - 1, LOCK_UN) == 0; }

/* SPI_GETOEMINFO (258): the device's model, here this machine's system and hardware names. */
int SystemParametersInfo(int action, int size, char *info, int winIni)
{
    struct utsname machine;
    if (action != 258 || uname(&machine) != 0) return 0;
    snprintf(info, size, "%s %s", machine.sysname, machine.machine);
    return 1;
}

/* A 20-byte id unique to this machine (its machine-id) and to the caller's application data. */
int GetDeviceUniqueID(const unsigned char *appData, int appDataSize, int version, unsigned char *id, int *idSize)
{
    char machine[64] = {0};
    uint64_t hash = 14695981039346656037ULL;
    FILE *f = fopen("/etc/machine-id", "r");
    if (!f || *idSize < 20) { if (f) fclose(f); return -1; }
    fread(machine, 1, sizeof machine - 1, f);
    fclose(f);
    for (int i = 0; i < 20; i++) {
        for (const char *c = machine; *c; c++) hash = (hash ^ (unsigned char)*c) * 1099511628211ULL;
        for (int j = 0; j < appDataSize; j++) hash = (hash ^ appData[j]) * 1099511628211ULL;
        id[i] = (unsigned char)(hash >> 56);
    }
    *idSize = 20;
    return 0;
}

/* cellcore.dll's connection manager: every destination maps to one network, and the link to it is
 * up (CONNMGR_STATUS_CONNECTED). */
int ConnMgrMapURL(const char *url, unsigned char *network, int *index)
{
    memset(network, 0, 16);
    return 0;
}

int ConnMgrEstablishConnectionSync(void *info, intptr_t *connection, int timeout, int *status)
{
    *connection = 1;
    *status = 0x10;
    return 0;
}
