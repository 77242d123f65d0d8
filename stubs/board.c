/* Stand-in for the 78K0 training board's serial monitor, not the board's own code.
   Opens a pseudo-terminal, links its slave at the path given, and answers
   "wr ADDR VAL" and "dump ADDR N" (hex) from 64 KiB of memory, echoing what it gets. */
#include <pty.h>
#include <stdio.h>
#include <string.h>
#include <termios.h>
#include <unistd.h>

static unsigned char mem[65536];
static int fd;

static void put(const char *s) { write(fd, s, strlen(s)); }

static void run(const char *line)
{
    unsigned a, v;
    char out[8], rest;
    if (sscanf(line, " wr %x %x %c", &a, &v, &rest) == 2) {
        mem[a & 0xffff] = v;
    } else if (sscanf(line, " dump %x %x %c", &a, &v, &rest) == 2) {
        snprintf(out, sizeof out, "%04X", a & 0xffff);
        put(out);
        while (v--) {
            snprintf(out, sizeof out, " %02X", mem[a++ & 0xffff]);
            put(out);
        }
        put("\r\n");
    } else {
        put("Error\r\n");
    }
}

int main(int argc, char **argv)
{
    int slave;
    char c, line[256], name[64];
    size_t n = 0;
    struct termios raw;
    if (argc != 2 || openpty(&fd, &slave, name, NULL, NULL) < 0) return 1;
    tcgetattr(slave, &raw);
    cfmakeraw(&raw);
    tcsetattr(slave, TCSANOW, &raw);
    unlink(argv[1]);
    if (symlink(name, argv[1]) < 0) return 1;
    while (read(fd, &c, 1) == 1) {
        write(fd, &c, 1);
        if (c != '\r') {
            if (n < sizeof line - 1) line[n++] = c;
            continue;
        }
        put("\n");
        line[n] = 0;
        n = 0;
        run(line);
    }
    return 0;
}
