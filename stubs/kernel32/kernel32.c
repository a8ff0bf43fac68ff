/* Stand-in for the Windows kernel32 functions that the parts declare with `Lib "kernel32"`
 * (003 Win32Declares.vb, 001 modIniFileFuncs.vb): built as libkernel32.so into the installation
 * folder, where Mono finds it for "kernel32". Only the called functions, doing the real work on Linux. */
#include <ctype.h>
#include <dirent.h>
#include <limits.h>
#include <signal.h>
#include <stdio.h>
#include <strings.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>
#include <unistd.h>

#define WAIT_OBJECT_0 0
#define WAIT_TIMEOUT 0x102
#define WAIT_FAILED (-1)

void Sleep(int ms)
{
    struct timespec t = { ms / 1000, (long)(ms % 1000) * 1000000L };
    while (nanosleep(&t, &t) != 0) ;
}

/* Copies s into buf of n characters: returns its length, or the size needed (with the null) if it does not fit. */
static int copy_out(const char *s, char *buf, int n)
{
    int len = (int)strlen(s);
    if (len >= n) return len + 1;
    memcpy(buf, s, len + 1);
    return len;
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* A Windows path (backslashes, any case) as it names a file here: separators turned, then each part
 * matched without case where the exact name is missing. A name without a folder is in the Windows folder. */
static void local_path(const char *win, char *out)
{
    char tmp[PATH_MAX], *part, *save;
    int i;
    snprintf(tmp, sizeof tmp, "%s", win);
    for (i = 0; tmp[i]; i++) if (tmp[i] == '\\') tmp[i] = '/';
    if (!strchr(tmp, '/')) { snprintf(out, PATH_MAX, "/etc/%s", tmp); return; }
    strcpy(out, tmp[0] == '/' ? "" : ".");
    for (part = strtok_r(tmp, "/", &save); part; part = strtok_r(NULL, "/", &save)) {
        size_t len = strlen(out);
        snprintf(out + len, PATH_MAX - len, "/%s", part);
        if (access(out, F_OK) != 0) {
            DIR *d;
            struct dirent *e;
            out[len] = 0;
            if ((d = opendir(len ? out : "/")) != NULL) {
                while ((e = readdir(d)) != NULL && strcasecmp(e->d_name, part) != 0) ;
                if (e) part = e->d_name;
                snprintf(out + len, PATH_MAX - len, "/%s", part);
                closedir(d);
            } else snprintf(out + len, PATH_MAX - len, "/%s", part);
        }
    }
}

/* The value of key in [section] of the INI file, names without case; else the default (trailing blanks
 * dropped). At most size-1 characters and a null are written; the result is the count written before it. */
int GetPrivateProfileStringA(const char *section, const char *key, const char *def, char *buf, int size, const char *file)
{
    char path[PATH_MAX], line[4096], value[4096], *s, *eq;
    int in = 0, len;
    FILE *f;
    if (buf == NULL || size <= 0) return 0;
    snprintf(value, sizeof value, "%s", def ? def : "");
    len = (int)strlen(value);
    while (len > 0 && value[len - 1] == ' ') value[--len] = 0;
    if (section && key && file) {
        local_path(file, path);
        if ((f = fopen(path, "r")) != NULL) {
            while (fgets(line, sizeof line, f)) {
                s = trim(line);
                if (*s == '[') {
                    char *end = strchr(s, ']');
                    if (end) *end = 0;
                    in = strcasecmp(trim(s + 1), section) == 0;
                } else if (in && *s != ';' && (eq = strchr(s, '=')) != NULL) {
                    *eq = 0;
                    if (strcasecmp(trim(s), key) == 0) {
                        s = trim(eq + 1);
                        len = (int)strlen(s);
                        if (len >= 2 && (s[0] == '"' || s[0] == '\'') && s[len - 1] == s[0]) { s[len - 1] = 0; s++; }
                        snprintf(value, sizeof value, "%s", s);
                        break;
                    }
                }
            }
            fclose(f);
        }
    }
    len = (int)strlen(value);
    if (len > size - 1) len = size - 1;
    memcpy(buf, value, len);
    buf[len] = 0;
    return len;
}

/* A process "handle" is its id; 0 when no such process runs. */
int OpenProcess(int access, int inherit, int pid)
{
    (void)access; (void)inherit;
    return pid > 0 && kill(pid, 0) == 0 ? pid : 0;
}

static int running(int pid)
{
    char path[64], state = 0;
    FILE *f;
    snprintf(path, sizeof path, "/proc/%d/stat", pid);
    if ((f = fopen(path, "r")) == NULL) return 0;
    if (fscanf(f, "%*d (%*[^)]) %c", &state) != 1) state = 0;
    fclose(f);
    return state != 0 && state != 'Z' && state != 'X';
}

/* Waits until the process has ended (WAIT_OBJECT_0) or ms have passed (WAIT_TIMEOUT); -1 waits with no limit. */
int WaitForSingleObject(int handle, int ms)
{
    int waited = 0;
    if (handle <= 0) return WAIT_FAILED;
    while (running(handle)) {
        if (ms != -1 && waited >= ms) return WAIT_TIMEOUT;
        Sleep(20);
        waited += 20;
    }
    return WAIT_OBJECT_0;
}

int CloseHandle(int handle)
{
    return handle > 0;
}

int GetWindowsDirectoryA(char *buf, int size)
{
    return copy_out("/etc", buf, size);
}

int GetCurrentDirectoryA(int size, char *buf)
{
    char cwd[PATH_MAX];
    if (getcwd(cwd, sizeof cwd) == NULL) return 0;
    return copy_out(cwd, buf, size);
}
