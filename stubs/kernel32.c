/* Stand-in for KERNEL32.DLL, not Windows' code: the profile calls that Module1 declares,
   over a plain INI file, and success for the modem-line ioctls that a pseudo-terminal
   refuses, so that a serial port opens on one. Preloaded into mono with LD_PRELOAD. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/ioctl.h>
#include <unistd.h>

/* Does text start with name (any case), followed by end? */
static int named(const char *text, const char *name, char end)
{
    size_t n = strlen(name);
    return strncasecmp(text, name, n) == 0 && text[n] == end;
}

int GetPrivateProfileString(const char *sec, const char *key, const char *def,
                            char *buf, int size, const char *file)
{
    char line[1024];
    int in = 0;
    FILE *f = fopen(file, "r");
    snprintf(buf, size, "%s", def);
    while (f && fgets(line, sizeof line, f)) {
        line[strcspn(line, "\r\n")] = 0;
        if (line[0] == '[')
            in = named(line + 1, sec, ']');
        else if (in && named(line, key, '='))
            snprintf(buf, size, "%s", line + strlen(key) + 1);
    }
    if (f) fclose(f);
    return strlen(buf);
}

int GetPrivateProfileInt(const char *sec, const char *key, int def, const char *file)
{
    char val[32];
    return GetPrivateProfileString(sec, key, "", val, sizeof val, file) ? atoi(val) : def;
}

/* Adds or replaces key=str in [sec], creating the file and the section as needed. */
int WritePrivateProfileString(const char *sec, const char *key, const char *str, const char *file)
{
    char line[1024], *text = NULL;
    size_t len = 0;
    int in = 0, done = 0;
    FILE *f = fopen(file, "r"), *out = open_memstream(&text, &len);
    while (f && fgets(line, sizeof line, f)) {
        line[strcspn(line, "\r\n")] = 0;
        if (in && !done && (line[0] == '[' || named(line, key, '='))) {
            fprintf(out, "%s=%s\n", key, str);
            done = 1;
            if (line[0] != '[') continue;
        }
        if (line[0] == '[') in = named(line + 1, sec, ']');
        fprintf(out, "%s\n", line);
    }
    if (f) fclose(f);
    if (!done) {
        if (!in) fprintf(out, "[%s]\n", sec);
        fprintf(out, "%s=%s\n", key, str);
    }
    fclose(out);
    f = fopen(file, "w");
    if (f) fwrite(text, 1, len, f), fclose(f);
    free(text);
    return f != NULL;
}

int ioctl(int fd, unsigned long req, ...)
{
    static int (*real)(int, unsigned long, void *);
    va_list ap;
    va_start(ap, req);
    void *arg = va_arg(ap, void *);
    va_end(ap);
    if (!real) real = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    int r = real(fd, req, arg);
    if (r < 0 && errno == ENOTTY &&
        (req == TIOCMGET || req == TIOCMSET || req == TIOCMBIS || req == TIOCMBIC)) {
        char *tty = ttyname(fd);
        if (tty && strncmp(tty, "/dev/pts/", 9) == 0) {
            if (req == TIOCMGET) *(int *)arg = 0;
            return 0;
        }
    }
    return r;
}
