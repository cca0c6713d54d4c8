/* Stand-in for FTD2XX.dll (the FTDI USB-serial chip's driver) and for the kernel32 event calls
 * (CreateEvent, SetEvent, ResetEvent, WaitForSingleObject, WaitForMultipleObjects, CloseHandle)
 * of the serial receiver classes (011_LT RIReceiver, 012_PriteRo FTD2XX module).
 * A device is a simulated serial receiver: a Unix-domain socket <folder>/<serial>.ser made by
 * "ReceiverSim.exe --serial", in the folder named by RECEIVER_SERIAL_DIR. The bytes of the
 * serial line pass through the socket; the chip's EEPROM user area holds the receiver's serial
 * number and cannot be written (the receiver is not licensed).
 * Built by stubs/FTD2XX/FTD2XX.targets: gcc -shared -fPIC -o libFTD2XX.so ftd2xx.c -lpthread */
#include <dirent.h>
#include <errno.h>
#include <poll.h>
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/eventfd.h>
#include <sys/ioctl.h>
#include <sys/socket.h>
#include <sys/time.h>
#include <sys/un.h>
#include <time.h>
#include <unistd.h>

typedef unsigned int DWORD;
typedef unsigned int FT_STATUS;
#define FT_OK 0
#define FT_INVALID_HANDLE 1
#define FT_DEVICE_NOT_FOUND 2
#define FT_DEVICE_NOT_OPENED 3
#define FT_IO_ERROR 4
#define FT_INVALID_PARAMETER 6
#define FT_EEPROM_WRITE_FAILED 12
#define FT_LIST_NUMBER_ONLY 0x80000000u
#define FT_LIST_BY_INDEX 0x40000000u
#define FT_OPEN_BY_SERIAL_NUMBER 1u
#define FT_OPEN_BY_DESCRIPTION 2u
#define FT_PURGE_RX 1u
#define WAIT_TIMEOUT 0x102u
#define INFINITE 0xFFFFFFFFu
#define MAXDEV 16
static const char *DESCRIPTION = "ResponseCard(R) RF Receiver";

/* ---- kernel32 events: each an eventfd (readable while signaled), so that every copy of
 * this library loaded in the process (one per application domain) sees the same events ---- */
typedef struct { int manual; int fd; } EVENT;

static int signaled(EVENT *e)
{
    struct pollfd p = { e->fd, POLLIN, 0 };
    return poll(&p, 1, 0) > 0;
}

static int consume(EVENT *e)
{
    uint64_t v;
    return read(e->fd, &v, sizeof v) == sizeof v;
}

void *CreateEvent(void *attributes, int manual, int initial, const char *name)
{
    EVENT *e = calloc(1, sizeof(EVENT));
    e->manual = manual;
    e->fd = eventfd(initial ? 1 : 0, EFD_NONBLOCK | EFD_CLOEXEC);
    return e;
}

int SetEvent(void *h)
{
    uint64_t one = 1;
    if (!h) return 0;
    if (!signaled(h) && write(((EVENT *)h)->fd, &one, sizeof one) != sizeof one) return 0;
    return 1;
}

int ResetEvent(void *h)
{
    if (!h) return 0;
    consume(h);
    return 1;
}

/* Events are kept: a thread may still be waiting on one when its owner closes it. */
void CloseHandle(void *h) { }

static long long now_ms(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return (long long)t.tv_sec * 1000 + t.tv_nsec / 1000000;
}

DWORD WaitForMultipleObjects(DWORD n, void **handles, int all, DWORD ms)
{
    struct pollfd p[64];
    long long end = now_ms() + ms;
    DWORD i;
    if (n > 64) n = 64;
    for (;;) {
        int count = 0, timeout;
        for (i = 0; i < n; i++) {
            EVENT *e = handles[i];
            if (!all && signaled(e)) {
                if (e->manual || consume(e)) return i;   /* an auto-reset event taken by another waiter: wait on */
            }
            count += signaled(e);
        }
        if (all && count == (int)n) {
            for (i = 0; i < n; i++)
                if (!((EVENT *)handles[i])->manual) consume(handles[i]);
            return 0;
        }
        if (ms == INFINITE) timeout = all ? 10 : -1;
        else {
            long long left = end - now_ms();
            if (left <= 0) return WAIT_TIMEOUT;
            timeout = all ? 10 : (int)left;
        }
        for (i = 0; i < n; i++) {
            p[i].fd = ((EVENT *)handles[i])->fd;
            p[i].events = POLLIN;
            p[i].revents = 0;
        }
        poll(p, n, timeout);
    }
}

DWORD WaitForSingleObject(void *h, DWORD ms)
{
    return WaitForMultipleObjects(1, &h, 0, ms);
}

/* ---- the devices ---- */
typedef struct {
    int fd;
    char name[128];
    DWORD readTimeout;
    void *rxEvent;
    volatile int open;
    pthread_t watcher;
} DEVICE;

static int cmp(const void *a, const void *b) { return strcmp((const char *)a, (const char *)b); }

/* The serial numbers of the receivers in the folder, sorted. */
static int list(char names[MAXDEV][128])
{
    const char *dir = getenv("RECEIVER_SERIAL_DIR");
    DIR *d;
    struct dirent *f;
    int n = 0;
    if (!dir || !(d = opendir(dir))) return 0;
    while ((f = readdir(d)) && n < MAXDEV) {
        size_t l = strlen(f->d_name);
        if (l > 4 && l < 120 && strcmp(f->d_name + l - 4, ".ser") == 0) {
            memcpy(names[n], f->d_name, l - 4);
            names[n][l - 4] = 0;
            n++;
        }
    }
    closedir(d);
    qsort(names, n, 128, cmp);
    return n;
}

static void describe(const char *name, DWORD flags, char *out)
{
    if (flags & FT_OPEN_BY_DESCRIPTION) strcpy(out, DESCRIPTION);
    else snprintf(out, 64, "FT%s", name);
}

FT_STATUS FT_ListDevices(void *arg1, void *arg2, DWORD flags)
{
    char names[MAXDEV][128];
    int n = list(names);
    if (flags & FT_LIST_NUMBER_ONLY) {
        *(DWORD *)arg1 = n;
        return FT_OK;
    }
    if (flags & FT_LIST_BY_INDEX) {
        DWORD i = (DWORD)(uintptr_t)arg1;
        if (i >= (DWORD)n) return FT_DEVICE_NOT_FOUND;
        describe(names[i], flags, (char *)arg2);
        return FT_OK;
    }
    return FT_INVALID_PARAMETER;
}

/* Signals the event of FT_SetEventNotification while bytes wait to be read. */
static void *watch(void *arg)
{
    DEVICE *dev = arg;
    while (dev->open) {
        struct pollfd p = { dev->fd, POLLIN, 0 };
        if (poll(&p, 1, 20) > 0 && dev->rxEvent) {
            SetEvent(dev->rxEvent);
            usleep(5000);
        }
    }
    return NULL;
}

static FT_STATUS open_name(const char *name, void **handle)
{
    struct sockaddr_un addr;
    DEVICE *dev;
    int fd = socket(AF_UNIX, SOCK_STREAM, 0);
    memset(&addr, 0, sizeof addr);
    addr.sun_family = AF_UNIX;
    snprintf(addr.sun_path, sizeof addr.sun_path, "%s/%s.ser", getenv("RECEIVER_SERIAL_DIR"), name);
    if (connect(fd, (struct sockaddr *)&addr, sizeof addr) != 0) {
        close(fd);
        return FT_DEVICE_NOT_OPENED;
    }
    dev = calloc(1, sizeof(DEVICE));
    dev->fd = fd;
    strcpy(dev->name, name);
    dev->open = 1;
    pthread_create(&dev->watcher, NULL, watch, dev);
    *handle = dev;
    return FT_OK;
}

FT_STATUS FT_Open(int number, void **handle)
{
    char names[MAXDEV][128];
    int n = list(names);
    if (number < 0 || number >= n) return FT_DEVICE_NOT_FOUND;
    return open_name(names[number], handle);
}

FT_STATUS FT_OpenEx(void *arg, DWORD flags, void **handle)
{
    char names[MAXDEV][128], text[128];
    int i, n = list(names);
    for (i = 0; i < n; i++) {
        describe(names[i], flags, text);
        if (strcmp(text, (const char *)arg) == 0) return open_name(names[i], handle);
    }
    return FT_DEVICE_NOT_FOUND;
}

FT_STATUS FT_Close(void *h)
{
    DEVICE *dev = h;
    if (!dev || !dev->open) return FT_INVALID_HANDLE;
    dev->open = 0;
    pthread_join(dev->watcher, NULL);
    close(dev->fd);
    return FT_OK;
}

FT_STATUS FT_SetBaudRate(void *h, DWORD baud) { return h ? FT_OK : FT_INVALID_HANDLE; }
FT_STATUS FT_SetDataCharacteristics(void *h, unsigned char bits, unsigned char stop, unsigned char parity) { return h ? FT_OK : FT_INVALID_HANDLE; }
FT_STATUS FT_ResetDevice(void *h) { return h ? FT_OK : FT_INVALID_HANDLE; }
FT_STATUS FT_SetBitMode(void *h, unsigned char mask, unsigned char mode) { return h ? FT_OK : FT_INVALID_HANDLE; }

FT_STATUS FT_SetTimeouts(void *h, DWORD readTimeout, DWORD writeTimeout)
{
    if (!h) return FT_INVALID_HANDLE;
    ((DEVICE *)h)->readTimeout = readTimeout;
    return FT_OK;
}

FT_STATUS FT_SetEventNotification(void *h, DWORD mask, void *event)
{
    if (!h) return FT_INVALID_HANDLE;
    ((DEVICE *)h)->rxEvent = event;
    return FT_OK;
}

FT_STATUS FT_GetStatus(void *h, DWORD *rx, DWORD *tx, DWORD *events)
{
    DEVICE *dev = h;
    int count = 0;
    if (!dev || !dev->open) return FT_INVALID_HANDLE;
    if (ioctl(dev->fd, FIONREAD, &count) != 0) return FT_IO_ERROR;
    *rx = count;
    *tx = 0;
    *events = 0;
    return FT_OK;
}

/* Reads until size bytes came or the read timeout (ms, 0 for none) passed. */
FT_STATUS FT_Read(void *h, void *buffer, DWORD size, DWORD *read)
{
    DEVICE *dev = h;
    DWORD got = 0;
    struct timeval start, now;
    if (!dev || !dev->open) return FT_INVALID_HANDLE;
    gettimeofday(&start, NULL);
    while (got < size) {
        long waited, left = -1;
        struct pollfd p = { dev->fd, POLLIN, 0 };
        ssize_t r;
        if (dev->readTimeout) {
            gettimeofday(&now, NULL);
            waited = (now.tv_sec - start.tv_sec) * 1000 + (now.tv_usec - start.tv_usec) / 1000;
            left = (long)dev->readTimeout - waited;
            if (left <= 0) break;
        }
        if (poll(&p, 1, (int)left) <= 0) break;
        r = recv(dev->fd, (char *)buffer + got, size - got, 0);
        if (r <= 0) { *read = got; return got ? FT_OK : FT_IO_ERROR; }
        got += r;
    }
    *read = got;
    return FT_OK;
}

FT_STATUS FT_Write(void *h, void *buffer, DWORD size, DWORD *written)
{
    DEVICE *dev = h;
    DWORD sent = 0;
    if (!dev || !dev->open) return FT_INVALID_HANDLE;
    while (sent < size) {
        ssize_t r = send(dev->fd, (char *)buffer + sent, size - sent, MSG_NOSIGNAL);
        if (r <= 0) { *written = sent; return FT_IO_ERROR; }
        sent += r;
    }
    *written = sent;
    return FT_OK;
}

FT_STATUS FT_Purge(void *h, DWORD mask)
{
    DEVICE *dev = h;
    char scratch[256];
    if (!dev || !dev->open) return FT_INVALID_HANDLE;
    if (mask & FT_PURGE_RX)
        while (recv(dev->fd, scratch, sizeof scratch, MSG_DONTWAIT) > 0) { }
    return FT_OK;
}

/* The EEPROM user area: the receiver's serial number, then a blank (no licence). */
FT_STATUS FT_EE_UARead(void *h, unsigned char *data, DWORD size, DWORD *read)
{
    DEVICE *dev = h;
    char area[160];
    DWORD n;
    if (!dev || !dev->open) return FT_INVALID_HANDLE;
    snprintf(area, sizeof area, "%s ", dev->name);
    n = strlen(area);
    if (n > size) n = size;
    memcpy(data, area, n);
    *read = n;
    return FT_OK;
}

/* The user area is write-protected: the simulated receiver stays unlicensed. */
FT_STATUS FT_EE_UAWrite(void *h, unsigned char *data, DWORD size)
{
    return h ? FT_EEPROM_WRITE_FAILED : FT_INVALID_HANDLE;
}
