/* Stand-in for the six kernel32 calls that ModINI.vb and ModBlockShell.vb declare, for Mono on Linux.
   Mono hands their strings over as UTF-8 and reads the returned buffer back as UTF-8. */
#include <ctype.h>
#include <errno.h>
#include <signal.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <unistd.h>
#include <sys/wait.h>

/* A backslash separates folders, as on Windows. */
static char *unix_path(const char *file)
{
    char *p = strdup(file), *c;
    for (c = p; *c; c++)
        if (*c == '\\') *c = '/';
    return p;
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* Splits line in place: 1 for "[name]", 2 for "name=value", else 0. */
static int split(char *line, char **name, char **value)
{
    char *s = trim(line), *e;
    if (*s == '[' && (e = strchr(s, ']'))) {
        *e = 0;
        *name = trim(s + 1);
        return 1;
    }
    if (!(e = strchr(s, '='))) return 0;
    *e = 0;
    *name = trim(s);
    *value = trim(e + 1);
    return 2;
}

int GetPrivateProfileStringW(const char *section, const char *key, const char *def, char *buffer, int size, const char *file)
{
    char *path = unix_path(file), *line = NULL, *name, *value;
    const unsigned char *v = (const unsigned char *)def;
    size_t cap = 0, len, i;
    int in = 0, kind, n = 0;
    FILE *f = fopen(path, "r");

    while (f && getline(&line, &cap, f) > 0) {
        kind = split(line, &name, &value);
        if (kind == 1) in = !strcasecmp(name, section);
        else if (kind == 2 && in && !strcasecmp(name, key)) {
            v = (const unsigned char *)value;
            break;
        }
    }
    len = strlen((const char *)v);
    if (len > (size_t)size - 1) {
        len = size - 1;
        while (len && (v[len] & 0xC0) == 0x80) len--;
    }
    memcpy(buffer, v, len);
    buffer[len] = 0;
    for (i = 0; i < len; i++) n += ((v[i] & 0xC0) != 0x80) + (v[i] >= 0xF0);
    if (f) fclose(f);
    free(line);
    free(path);
    return n;
}

int WritePrivateProfileStringW(const char *section, const char *key, const char *value, const char *file)
{
    char *path = unix_path(file), *temp = malloc(strlen(path) + 5), *line = NULL, *copy, *name, *v;
    size_t cap = 0;
    int in = 0, done = 0, kind;
    FILE *f = fopen(path, "r"), *out;

    sprintf(temp, "%s.tmp", path);
    out = fopen(temp, "w");
    while (out && f && getline(&line, &cap, f) > 0) {
        copy = strdup(line);
        kind = split(copy, &name, &v);
        if (kind == 1 && in && !done)
            done = fprintf(out, "%s=%s\n", key, value);
        if (kind == 1) in = !strcasecmp(name, section);
        if (kind == 2 && in && !done && !strcasecmp(name, key))
            done = fprintf(out, "%s=%s\n", key, value);
        else
            fprintf(out, "%s%s", line, strchr(line, '\n') ? "" : "\n");
        free(copy);
    }
    if (out && !done && in) fprintf(out, "%s=%s\n", key, value);
    else if (out && !done) fprintf(out, "[%s]\n%s=%s\n", section, key, value);
    if (f) fclose(f);
    if (out) fclose(out);
    done = out && !rename(temp, path);
    free(line);
    free(temp);
    free(path);
    return done;
}

/* A handle stands for the process id. */
intptr_t OpenProcess(int access, int inherit, int pid)
{
    return pid > 0 && (!kill(pid, 0) || errno == EPERM) ? pid : 0;
}

int GetExitCodeProcess(intptr_t process, int *code)
{
    siginfo_t info = {0};

    if (process <= 0) return 0;
    /* Looks at an ended child without reaping it: Mono reaps the children it started. */
    if (!waitid(P_PID, process, &info, WEXITED | WNOHANG | WNOWAIT))
        *code = info.si_pid ? info.si_status : 259;
    else
        *code = !kill(process, 0) || errno == EPERM ? 259 : 0;
    return 1;
}

/* A process id holds nothing to release. */
int CloseHandle(intptr_t handle)
{
    return handle > 0;
}

void Sleep(int milliseconds)
{
    usleep(milliseconds * 1000);
}
