/*
 * Stand-in for the vendor's native library linetD2_x64.dll (built by gcc into a file of that name).
 * GetDYFInfo hands out the package list read from the file that LINETD2_PACKAGE_LIST names
 * (empty when it is not set or can't be read), as a UTF-16 string. CheckVersion is a licence
 * check: this stand-in always answers no.
 */
#include <stdio.h>
#include <stdlib.h>
#include <stdint.h>

static uint16_t *list;

int Init2(int v)
{
    return 1;
}

int GetDYFInfo(uint16_t **p)
{
    const char *name = getenv("LINETD2_PACKAGE_LIST");
    FILE *f = name ? fopen(name, "rb") : NULL;
    size_t n = 0;
    int c;

    free(list);
    list = malloc(sizeof(uint16_t));
    if (f) {
        /* UTF-8 to UTF-16, one line: the list ends at the first line break */
        while ((c = fgetc(f)) != EOF && c != '\n' && c != '\r') {
            uint32_t cp = c;
            int more = c >= 0xF0 ? 3 : c >= 0xE0 ? 2 : c >= 0xC0 ? 1 : 0;
            if (more)
                cp = c & (0x3F >> more);
            while (more-- > 0 && (c = fgetc(f)) != EOF)
                cp = (cp << 6) | (c & 0x3F);
            list = realloc(list, (n + 3) * sizeof(uint16_t));
            if (cp > 0xFFFF) {
                cp -= 0x10000;
                list[n++] = 0xD800 | (cp >> 10);
                cp = 0xDC00 | (cp & 0x3FF);
            }
            list[n++] = cp;
        }
        fclose(f);
    }
    list[n] = 0;
    *p = list;
    return 1;
}

int CheckVersion(void)
{
    return 0;
}
