/*
 * Stand-in for the ART2933 card's native driver (the Windows DLL "ART2933"), which this machine
 * lacks. It is not the driver and drives no device: it holds the card's 16 digital inputs and
 * 16 digital outputs as two text files in the folder that the environment variable ART2933_CARD
 * names, DI and DO, each 16 characters '0'/'1', channel 0 first.
 * It has only the four functions that Form1 calls, with the signatures of src/PCI-8932.vb.
 * Build: gcc -shared -fPIC -o stubs/libART2933.so stubs/ART2933.c
 */
#include <stdio.h>
#include <stdlib.h>
#include <sys/stat.h>

#define LINES 16
#define INVALID_HANDLE_VALUE ((void *)-1)

static int card;
static char folder[4096];

static FILE *open_line_file(void *hDevice, const char *name, const char *mode)
{
    char path[4200];
    if (hDevice != &card)
        return NULL;
    snprintf(path, sizeof path, "%s/%s", folder, name);
    return fopen(path, mode);
}

void *ART2933_CreateDevice(unsigned short wBaseAddress)
{
    const char *dir = getenv("ART2933_CARD");
    struct stat st;
    (void)wBaseAddress;
    if (dir == NULL || stat(dir, &st) != 0 || !S_ISDIR(st.st_mode))
        return INVALID_HANDLE_VALUE;
    snprintf(folder, sizeof folder, "%s", dir);
    return &card;
}

int ART2933_GetDeviceDI(void *hDevice, unsigned char *bDISts)
{
    char text[LINES];
    FILE *f = open_line_file(hDevice, "DI", "r");
    size_t n;
    int i;
    if (f == NULL)
        return 0;
    n = fread(text, 1, LINES, f);
    fclose(f);
    if (n < LINES)
        return 0;
    for (i = 0; i < LINES; i++)
        bDISts[i] = text[i] == '1';
    return 1;
}

int ART2933_SetDeviceDO(void *hDevice, unsigned char *bDOSts)
{
    FILE *f = open_line_file(hDevice, "DO", "w");
    int i, ok;
    if (f == NULL)
        return 0;
    for (i = 0; i < LINES; i++)
        fputc(bDOSts[i] ? '1' : '0', f);
    ok = fputc('\n', f) != EOF;
    return fclose(f) == 0 && ok;
}

int ART2933_ReleaseDevice(void *hDevice)
{
    return hDevice == &card;
}
