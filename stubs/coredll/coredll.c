/*
 * Stands in for Windows CE's coredll.dll (also declared as "Coredll"): only the functions that
 * Dorvalin reaches. Built with gcc as libcoredll.so and mapped with <dllmap> in Dorvalin.exe.config.
 * Mono stores errno as the last Win32 error after each call, so errno is the error code here.
 *
 * CreateMutex  a real single-instance lock: flock on "coredll-mutex-<name>" in $TMPDIR (or /tmp);
 *              a second holder gets a handle and errno 183 (ERROR_ALREADY_EXISTS).
 * GetSystemTime / SetSystemTime  the real UTC clock; setting it is accepted and leaves the clock.
 * KernelIoControl  IOCTL_HAL_REBOOT (the warm boot) ends the process, as a reboot would.
 * GetSystemPowerStatusEx / Ex2  a device on mains power with a full battery.
 * RegisterHotKey, UnregisterHotKey, UnregisterFunc1, keybd_event, GetCapture  no effect.
 */
#include <errno.h>
#include <fcntl.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/file.h>
#include <time.h>
#include <unistd.h>

#define ERROR_ALREADY_EXISTS 183
#define IOCTL_HAL_REBOOT 0x0101003C
#define BATTERY_FLAG_HIGH 0x01
#define BATTERY_LIFE_UNKNOWN 0xFFFFFFFFu

typedef struct {
    uint16_t wYear, wMonth, wDayOfWeek, wDay, wHour, wMinute, wSecond, wMilliseconds;
} SYSTEMTIME;

typedef struct {
    uint8_t ACLineStatus, BatteryFlag, BatteryLifePercent, Reserved1;
    uint32_t BatteryLifeTime, BatteryFullLifeTime;
    uint8_t Reserved2, BackupBatteryFlag, BackupBatteryLifePercent, Reserved3;
    uint32_t BackupBatteryLifeTime, BackupBatteryFullLifeTime;
} SYSTEM_POWER_STATUS_EX;

typedef struct {
    SYSTEM_POWER_STATUS_EX ex;
    uint32_t BatteryVoltage, BatteryCurrent, BatteryAverageCurrent, BatteryAverageInterval;
    uint32_t BatterymAHourConsumed, BatteryTemperature, BackupBatteryVoltage;
    uint8_t BatteryChemistry;
} SYSTEM_POWER_STATUS_EX2;

void *CreateMutex(void *attributes, int initialOwner, const char *name)
{
    const char *dir = getenv("TMPDIR");
    char path[4096];
    int fd;
    size_t i, start;

    (void)attributes;
    (void)initialOwner;
    snprintf(path, sizeof path, "%s/coredll-mutex-", dir && *dir ? dir : "/tmp");
    start = strlen(path);
    snprintf(path + start, sizeof path - start, "%s", name ? name : "");
    for (i = start; path[i]; i++)
        if (path[i] == '/')
            path[i] = '_';
    fd = open(path, O_RDONLY | O_CREAT | O_CLOEXEC, 0666);
    if (fd < 0)
        return NULL; /* errno tells why */
    if (flock(fd, LOCK_EX | LOCK_NB) == 0) {
        errno = 0;
    } else if (errno == EWOULDBLOCK) {
        errno = ERROR_ALREADY_EXISTS;
    } else {
        int e = errno;
        close(fd);
        errno = e;
        return NULL;
    }
    /* The descriptor stays open, and the lock held, until the process ends. */
    return (void *)(intptr_t)(fd + 1);
}

int RegisterHotKey(void *hWnd, int id, int modifiers, int key)
{
    (void)hWnd; (void)id; (void)modifiers; (void)key;
    return 1;
}

int UnregisterHotKey(void *hWnd, int id)
{
    (void)hWnd; (void)id;
    return 1;
}

int UnregisterFunc1(int modifiers, int key)
{
    (void)modifiers; (void)key;
    return 1;
}

void *GetCapture(void)
{
    return NULL;
}

void keybd_event(uint8_t vk, uint8_t scan, int flags, int extraInfo)
{
    (void)vk; (void)scan; (void)flags; (void)extraInfo;
}

void GetSystemTime(SYSTEMTIME *st)
{
    struct timespec ts;
    struct tm tm;

    clock_gettime(CLOCK_REALTIME, &ts);
    gmtime_r(&ts.tv_sec, &tm);
    st->wYear = (uint16_t)(tm.tm_year + 1900);
    st->wMonth = (uint16_t)(tm.tm_mon + 1);
    st->wDayOfWeek = (uint16_t)tm.tm_wday;
    st->wDay = (uint16_t)tm.tm_mday;
    st->wHour = (uint16_t)tm.tm_hour;
    st->wMinute = (uint16_t)tm.tm_min;
    st->wSecond = (uint16_t)tm.tm_sec;
    st->wMilliseconds = (uint16_t)(ts.tv_nsec / 1000000);
}

uint32_t SetSystemTime(const SYSTEMTIME *st)
{
    (void)st;
    return 1;
}

int KernelIoControl(int code, void *inBuf, int inSize, void *outBuf, int outSize, int bytesReturned)
{
    (void)inBuf; (void)inSize; (void)outBuf; (void)outSize; (void)bytesReturned;
    if (code == IOCTL_HAL_REBOOT) {
        fprintf(stderr, "coredll: KernelIoControl(IOCTL_HAL_REBOOT): warm boot, the process ends\n");
        exit(0);
    }
    return 0;
}

static void power_status(SYSTEM_POWER_STATUS_EX2 *s)
{
    memset(s, 0, sizeof *s);
    s->ex.ACLineStatus = 1;
    s->ex.BatteryFlag = BATTERY_FLAG_HIGH;
    s->ex.BatteryLifePercent = 100;
    s->ex.BatteryLifeTime = BATTERY_LIFE_UNKNOWN;
    s->ex.BatteryFullLifeTime = BATTERY_LIFE_UNKNOWN;
    s->ex.BackupBatteryFlag = BATTERY_FLAG_HIGH;
    s->ex.BackupBatteryLifePercent = 100;
    s->ex.BackupBatteryLifeTime = BATTERY_LIFE_UNKNOWN;
    s->ex.BackupBatteryFullLifeTime = BATTERY_LIFE_UNKNOWN;
}

uint32_t GetSystemPowerStatusEx(SYSTEM_POWER_STATUS_EX *status, int update)
{
    SYSTEM_POWER_STATUS_EX2 s;

    (void)update;
    power_status(&s);
    *status = s.ex;
    return 1;
}

/* Returns the number of bytes copied: the structure, or len if that is shorter. */
uint32_t GetSystemPowerStatusEx2(SYSTEM_POWER_STATUS_EX2 *status, uint32_t len, int update)
{
    SYSTEM_POWER_STATUS_EX2 s;

    (void)update;
    power_status(&s);
    if (len > sizeof s)
        len = sizeof s;
    memcpy(status, &s, len);
    return len;
}
