/*
 * Stand-in for FTDI's D2XX driver (libftd2xx.so, FTD2XX.DLL on Windows) with a BRIBEZA twin-motor
 * controller behind one FT232 adapter. Neither can be had here. Only the D2XX calls that
 * src/Pcbm_control.vb declares, with the parameter types those Declares pass (the handle is an
 * Integer). Behind them a plain controller model: command lines run on a worker thread, replies
 * are computed from the memory and the motors' state in the formats that src/Motorlab.vb and
 * src/Micropulse.vb parse, and a DTR pulse breaks a running repeat.
 */
#include <math.h>
#include <pthread.h>
#include <stdarg.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>

#define FT_OK 0
#define FT_INVALID_HANDLE 1
#define FT_DEVICE_NOT_FOUND 2
#define FT_DEVICE_NOT_OPENED 3
#define FT_LIST_NUMBER_ONLY 0x80000000u
#define FT_LIST_BY_INDEX 0x40000000u
#define FT_OPEN_BY_DESCRIPTION 2
#define FT_PURGE_RX 1
#define FT_PURGE_TX 2

#define HANDLE 1
#define DESCRIPTION "BRIBEZA Twin Motor Kit"
#define SERIAL "BZ26080001"

#define P 100000LL    /* rotor micro-units in one count */
#define PLAY 3000     /* units a direction reversal takes up before the rotor moves */
#define STROKE 12000  /* counts a spindle travels from its start to the hard stop */

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static pthread_cond_t wake = PTHREAD_COND_INITIALIZER;
static int is_open, started, running, brk;
static char *tx, *rx;
static size_t txlen, txcap, rxlen, rxcap;

static unsigned char mem[256];
static struct motor {
    long long angle;  /* rotor angle in micro-units */
    long long offset; /* counter minus the count the angle is in, set by Z */
    int lastdir, slack;
} mot[5];
static int quiet, analog;

static void append(char **buf, size_t *len, size_t *cap, const char *s, size_t n)
{
    if (*len + n > *cap) {
        *cap = (*len + n) * 2;
        *buf = realloc(*buf, *cap);
    }
    memcpy(*buf + *len, s, n);
    *len += n;
}

/* Appends one whole report to the reply. */
static void emit(const char *fmt, ...)
{
    char s[256];
    va_list ap;
    va_start(ap, fmt);
    vsnprintf(s, sizeof s, fmt, ap);
    va_end(ap);
    append(&rx, &rxlen, &rxcap, s, strlen(s));
}

static long rd(int adr, int width)
{
    unsigned long v = 0;
    for (int i = width - 1; i >= 0; i--)
        v = (v << 8) | mem[(adr + i) & 255];
    return width == 4 ? (long)(int32_t)v : (long)v;
}

static void wr(int adr, int width, long v)
{
    for (int i = 0; i < width; i++)
        mem[(adr + i) & 255] = (unsigned char)(v >> (8 * i));
}

static int block(int m) { return 48 + 24 * (m - 1); }

static int active(void) { return mem[1] >= 1 && mem[1] <= 4 ? mem[1] : 1; }

static long long count_of(struct motor *m)
{
    long long a = m->angle;
    return a >= 0 ? a / P : -((-a + P - 1) / P);
}

static long long counter(int n) { return count_of(&mot[n]) + mot[n].offset; }

static void sync_counters(void)
{
    for (int n = 1; n <= 4; n++)
        wr(block(n), 4, (long)counter(n));
}

/* One sensor reads 1 on every other count; quadrature steps 0, 1, 3, 2 over four counts. */
static int sensor(int n)
{
    static const int quad[4] = {0, 1, 3, 2};
    long long k = count_of(&mot[n]);
    if (mem[block(n) + 12] == 4)
        return quad[((k % 4) + 4) % 4];
    return (int)(((k % 2) + 2) % 2);
}

/* The level UP and UN look at: sensor A (states 2 and 3) in quadrature. */
static int level(int n)
{
    return mem[block(n) + 12] == 4 ? sensor(n) >> 1 : sensor(n);
}

static void defaults(void)
{
    static const char *names[4] = {"Wheel", "Spindle", "Disc 3", "Disc 4"};
    static const int types[4] = {0, 1, 4, 2};
    wr(1, 1, 1);
    wr(2, 2, 2000);
    wr(4, 2, 50);
    wr(6, 2, 400);
    wr(16, 2, 3000);
    wr(18, 1, 10);
    wr(19, 1, 5);
    wr(20, 1, 10);
    wr(21, 1, 5);
    for (int n = 1; n <= 4; n++) {
        int b = block(n);
        wr(b + 4, 1, 2);
        wr(b + 5, 2, 20);
        wr(b + 7, 1, 128);
        wr(b + 8, 1, 100);
        wr(b + 9, 1, 100);
        wr(b + 10, 2, 500);
        wr(b + 12, 1, types[n - 1]);
        wr(b + 13, 2, 50);
        wr(b + 15, 1, n == 2);
        char name[9];
        snprintf(name, sizeof name, "%-8s", names[n - 1]);
        memcpy(mem + b + 16, name, 8);
        mot[n].angle = P / 2;
    }
    wr(235 + 5, 4, 10000);
    sync_counters();
}

/* S and G: whole counts, ending at a count's middle; a spindle stops at its hard stop. */
static void move(const char *tok, long long n)
{
    int a = active(), b = block(a);
    struct motor *m = &mot[a];
    int dir = n > 0 ? 1 : n < 0 ? -1 : 0;
    long veff = rd(16, 2) * mem[b + (dir < 0 ? 9 : 8)] / 100;
    long long start = counter(a), target = count_of(m) + n;
    int timeout = veff == 0;
    if (!timeout) {
        if (mem[b + 15] == 1 && target > STROKE) {
            target = STROKE;
            timeout = 1;
        }
        m->angle = target * P + P / 2;
        if (dir) {
            m->lastdir = dir;
            m->slack = 0;
        }
    }
    long step = n == 0 || veff == 0 ? 0 : 30000000 / veff;
    if (quiet)
        return;
    emit("%s\r\nStart pos: %lld for motor %d\r\nEnd   pos: %lld for motor %d\r\n", tok, start, a,
         counter(a), a);
    emit("Steptime(us)= %ld\r\nCurrent mA: %ld\r\nSensor state: %d\r\n%s", step, step ? veff / 10 : 0,
         sensor(a), timeout ? "Time out!\r\n" : "");
}

static void upulse(struct motor *m, int dir)
{
    long u = rd(4, 2) * rd(16, 2) / 1000;
    if (dir != m->lastdir) {
        m->lastdir = dir;
        m->slack = PLAY;
    }
    long take = u < m->slack ? u : m->slack;
    m->slack -= take;
    m->angle += dir * (u - take);
}

/* U, UP and UN: micro-pulses; UP/UN stop when the level is reached, at most |n| pulses. */
static void micro(const char *arg, int until, long long n)
{
    int a = active();
    int dir = n < 0 ? -1 : 1;
    long long todo = n < 0 ? -n : n, done = 0;
    while (done < todo && (until < 0 || level(a) != until)) {
        upulse(&mot[a], dir);
        done++;
    }
    if (analog) {
        int b = block(analog);
        double v = mem[b + 7] / 255.0 * 2500 * sin(2 * M_PI * mot[analog].angle / (2.0 * P));
        emit("mV: %ld\r\nSensor state: %d\r\n", lround(v), sensor(a));
    } else if (!quiet) {
        emit("%s\r\nMicropulses: %lld\r\nSensor state: %d\r\n", arg, done, sensor(a));
    }
}

static void command(const char *c)
{
    char *at;
    if (c[0] == 'R') {
        int w = c[1] == 'L' ? 4 : c[1] == 'D' ? 2 : 1, adr = atoi(c + (w > 1 ? 2 : 1));
        emit("R%s%d: %ld\r\n", w == 4 ? "L" : w == 2 ? "D" : "", adr, rd(adr, w));
    } else if (c[0] == 'W' && (at = strchr(c, '@'))) {
        int w = c[1] == 'D' ? 2 : 1, adr = atoi(at + 1);
        long v = atol(c + w);
        wr(adr, w, v);
        if (!quiet)
            emit("W%s%d: %ld\r\n", w == 2 ? "D" : "", adr, v);
    } else if (c[0] == 'M') {
        int n = atoi(c + 1);
        if (n < 1 || n > 4)
            emit("M? %s\r\n", c + 1);
        else {
            wr(1, 1, n);
            if (!quiet)
                emit("M%d selected\r\n", n);
        }
    } else if (c[0] == 'S' || c[0] == 'G') {
        long long n = atoll(c + 1);
        move(c, c[0] == 'S' ? n : n - counter(active()));
    } else if (c[0] == 'Z') {
        int a = active();
        mot[a].offset = atoll(c + 1) - count_of(&mot[a]);
        if (!quiet)
            emit("Z%lld\r\nSensor state: %d\r\n", counter(a), sensor(a));
    } else if (!strncmp(c, "UP", 2) || !strncmp(c, "UN", 2)) {
        micro(c, c[1] == 'P', atoll(c + 2));
    } else if (c[0] == 'U') {
        micro(c, -1, atoll(c + 1));
    } else if (!strcmp(c, "P-")) {
        emit("P- power off\r\n");
    } else if (!strcmp(c, "P")) {
        emit("P\r\n*** Twin Motor Controller V2.1 by BRIBEZA. 2026-08-01 ***\r\n");
    } else if (!strcmp(c, "Q-") || !strcmp(c, "Q")) {
        quiet = c[1] != '-';
    } else if (c[0] == 'A') {
        analog = atoi(c + 1) >= 1 && atoi(c + 1) <= 4 ? atoi(c + 1) : 0;
    } else if (c[0] != 'X' && c[0] != 'D' && c[0]) {
        emit("? %s\r\n", c);
    }
    sync_counters();
}

/* Waits ms, returning early on a DTR break. Called with the lock held. */
static void pause_ms(long ms)
{
    struct timespec t;
    clock_gettime(CLOCK_REALTIME, &t);
    t.tv_sec += ms / 1000;
    t.tv_nsec += (ms % 1000) * 1000000L;
    if (t.tv_nsec >= 1000000000L) {
        t.tv_sec++;
        t.tv_nsec -= 1000000000L;
    }
    while (!brk && pthread_cond_timedwait(&wake, &lock, &t) == 0)
        ;
}

/* A line: commands separated by commas; X<n> runs those before it n times in all, D<n> waits
 * n ms between the runs. */
static void run_line(char *line)
{
    char *cmds[256];
    int n = 0, x = -1;
    long reps = 1, delay = 0;
    for (char *p = line; *p; p++)
        if (*p >= 'a' && *p <= 'z')
            *p -= 32;
    for (char *t = strtok(line, ", \n"); t && n < 256; t = strtok(NULL, ", \n")) {
        if (t[0] == 'X' && x < 0) {
            x = n;
            reps = atol(t + 1);
        } else if (t[0] == 'D') {
            delay = atol(t + 1);
        }
        cmds[n++] = t;
    }
    analog = 0;
    for (long r = 0; r < reps && !brk; r++) {
        if (r > 0 && delay > 0)
            pause_ms(delay);
        for (int i = 0; i < (x < 0 ? n : x) && !brk; i++)
            command(cmds[i]);
    }
    for (int i = x + 1; x >= 0 && i < n && !brk; i++)
        command(cmds[i]);
}

static void *worker(void *arg)
{
    (void)arg;
    pthread_mutex_lock(&lock);
    for (;;) {
        char *cr;
        while (!(cr = memchr(tx, '\r', txlen)))
            pthread_cond_wait(&wake, &lock);
        size_t n = cr - tx;
        char *line = malloc(n + 1);
        memcpy(line, tx, n);
        line[n] = 0;
        memmove(tx, cr + 1, txlen - n - 1);
        txlen -= n + 1;
        running = 1;
        brk = 0;
        run_line(line);
        free(line);
        emit(">");
        running = 0;
    }
    return NULL;
}

int FT_ListDevices(void *arg1, char *arg2, unsigned flags)
{
    if (flags & FT_LIST_NUMBER_ONLY) {
        *(int *)arg1 = 1;
        return FT_OK;
    }
    if (!(flags & FT_LIST_BY_INDEX) || (int)(intptr_t)arg1 != 0)
        return FT_DEVICE_NOT_FOUND;
    strcpy(arg2, (flags & 3) == FT_OPEN_BY_DESCRIPTION ? DESCRIPTION : SERIAL);
    return FT_OK;
}

int FT_OpenEx(const char *arg, int flags, int *handle)
{
    if (flags != FT_OPEN_BY_DESCRIPTION || strcmp(arg, DESCRIPTION))
        return FT_DEVICE_NOT_FOUND;
    pthread_mutex_lock(&lock);
    if (!started) {
        pthread_t t;
        defaults();
        pthread_create(&t, NULL, worker, NULL);
        started = 1;
    }
    if (is_open) { /* the adapter is held by an earlier open, as by another program */
        pthread_mutex_unlock(&lock);
        return FT_DEVICE_NOT_OPENED;
    }
    is_open = 1;
    txlen = rxlen = 0;
    pthread_mutex_unlock(&lock);
    *handle = HANDLE;
    return FT_OK;
}

static int check(int h)
{
    return h == HANDLE && is_open ? FT_OK : FT_INVALID_HANDLE;
}

int FT_Close(int h)
{
    if (check(h))
        return FT_INVALID_HANDLE;
    is_open = 0;
    return FT_OK;
}

int FT_ResetDevice(int h) { return check(h); }
int FT_SetBaudRate(int h, int baud) { (void)baud; return check(h); }
int FT_SetDataCharacteristics(int h, unsigned char bits, unsigned char stop, unsigned char parity)
{
    (void)bits, (void)stop, (void)parity;
    return check(h);
}
int FT_SetFlowControl(int h, unsigned short flow, unsigned char xon, unsigned char xoff)
{
    (void)flow, (void)xon, (void)xoff;
    return check(h);
}
int FT_ClrRts(int h) { return check(h); }
int FT_ClrDtr(int h) { return check(h); }

/* DTR is the controller's break line: a running line stops at once. */
int FT_SetDtr(int h)
{
    if (check(h))
        return FT_INVALID_HANDLE;
    pthread_mutex_lock(&lock);
    if (running) {
        brk = 1;
        pthread_cond_broadcast(&wake);
    }
    pthread_mutex_unlock(&lock);
    return FT_OK;
}

int FT_Purge(int h, int mask)
{
    if (check(h))
        return FT_INVALID_HANDLE;
    pthread_mutex_lock(&lock);
    if (mask & FT_PURGE_RX)
        rxlen = 0;
    if (mask & FT_PURGE_TX)
        txlen = 0;
    pthread_mutex_unlock(&lock);
    return FT_OK;
}

int FT_Write(int h, const char *buf, int n, int *written)
{
    if (check(h))
        return FT_INVALID_HANDLE;
    pthread_mutex_lock(&lock);
    append(&tx, &txlen, &txcap, buf, n);
    pthread_cond_broadcast(&wake);
    pthread_mutex_unlock(&lock);
    *written = n;
    return FT_OK;
}

int FT_GetQueueStatus(int h, int *rxbytes)
{
    if (check(h))
        return FT_INVALID_HANDLE;
    pthread_mutex_lock(&lock);
    *rxbytes = (int)rxlen;
    pthread_mutex_unlock(&lock);
    return FT_OK;
}

int FT_Read(int h, char *buf, int n, int *got)
{
    if (check(h))
        return FT_INVALID_HANDLE;
    pthread_mutex_lock(&lock);
    size_t k = (size_t)n < rxlen ? (size_t)n : rxlen;
    memcpy(buf, rx, k);
    memmove(rx, rx + k, rxlen - k);
    rxlen -= k;
    pthread_mutex_unlock(&lock);
    *got = (int)k;
    return FT_OK;
}
