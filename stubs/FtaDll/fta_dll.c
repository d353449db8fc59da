/* Stand-in for FTA_DLL.dll, the native driver of the QUARIBEX FTA firmness tester that FtaWcf.Server (002)
   calls through DllImport (mapped to libFTA_DLL.so by FtaWcf.Server.exe.config under Mono).
   The tester's serial port is a text file named by the environment variable FTA_READINGS: FTAInit opens it
   (no file, no connection), and each line added to it from then on is one fruit pressed, its maximum firmness,
   read as it comes (lines already there were pressed before the tester was connected). Only the exports that 002
   calls are here. */
#define _GNU_SOURCE
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <locale.h>

static FILE *port;      /* the "serial port" */
static int armed;       /* FTADoFirmnessReading asked for the next reading */
static int ready;       /* a reading waits to be read by FTAReadMaxFirmness */
static float maxFirmness;

void FTAInit(void)
{
    const char *path = getenv("FTA_READINGS");
    if (port == NULL && path != NULL && *path != '\0' && (port = fopen(path, "r")) != NULL)
        fseek(port, 0, SEEK_END);
}

void FTAQuit(void)
{
    if (port != NULL)
        fclose(port);
    port = NULL;
    armed = ready = 0;
}

/* The vendor's set-up (choice of port): the port is the FTA_READINGS file. */
void FTASetup(void)
{
}

/* Probe up: there is no probe to move. */
void FTABack(void)
{
}

void FTACancel(void)
{
    armed = ready = 0;
}

void FTADoFirmnessReading(void)
{
    armed = 1;
    ready = 0;
}

/* Takes the next whole line of the port, if one has come, as the armed reading. */
static void poll_port(void)
{
    static locale_t c_locale;
    char line[128];
    long start;

    if (port == NULL || !armed || ready)
        return;
    if (c_locale == (locale_t)0)
        c_locale = newlocale(LC_NUMERIC_MASK, "C", (locale_t)0);
    for (;;) {
        start = ftell(port);
        if (fgets(line, sizeof line, port) == NULL || strchr(line, '\n') == NULL) {
            clearerr(port);
            fseek(port, start, SEEK_SET);
            return;
        }
        if (strspn(line, " \t\r\n") == strlen(line))
            continue;
        maxFirmness = strtof_l(line, NULL, c_locale);
        armed = 0;
        ready = 1;
        return;
    }
}

/* Bit 1: a firmness reading is ready; bit 3: connected to the serial port. */
int FTAStatus(void)
{
    poll_port();
    return (ready ? 1 : 0) | (port != NULL ? 4 : 0);
}

/* Whether bit num (1-based) of FTAStatus is set. */
int FTABitStatus(int num)
{
    return (FTAStatus() >> (num - 1)) & 1;
}

/* The tester keeps the maximum firmness of the last fruit pressed: a process that never connected to the port (the
   reading button of QC Mobile's check) reads it from the port's last line. */
static float last_reading(void)
{
    const char *path = getenv("FTA_READINGS");
    FILE *f = path != NULL && *path != '\0' ? fopen(path, "r") : NULL;
    locale_t c_locale;
    char line[128];
    float last = 0;

    if (f == NULL)
        return 0;
    c_locale = newlocale(LC_NUMERIC_MASK, "C", (locale_t)0);
    while (fgets(line, sizeof line, f) != NULL)
        if (strspn(line, " \t\r\n") != strlen(line))
            last = strtof_l(line, NULL, c_locale);
    freelocale(c_locale);
    fclose(f);
    return last;
}

float FTAReadMaxFirmness(void)
{
    if (port == NULL)
        return last_reading();
    ready = 0;
    return maxFirmness;
}
