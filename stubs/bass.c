/* Stand-in for the BASS audio engine (bass.dll), used by clsBASS under Mono. It plays nothing:
 * a stream is an opened file whose length is its size in bytes, and while it plays its position
 * advances with the clock at freq*4 bytes a second (16-bit stereo). When a playing stream
 * reaches its end, its end sync is called from the stand-in's own thread, as the engine does. */
#include <pthread.h>
#include <stdio.h>
#include <string.h>
#include <time.h>
#include <unistd.h>

#define MAX_STREAMS 64
#define SYNC_END 2

typedef void (*SyncProc)(int handle, int channel, int data, int user);

typedef struct {
    int handle, length, base, playing;
    double start;
    SyncProc proc;
    int sync, user;
} stream_t;

static stream_t streams[MAX_STREAMS];
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static pthread_t watcher;
static int running, freq, buffer, last_handle;

static double now(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return ts.tv_sec + ts.tv_nsec / 1e9;
}

static stream_t *find(int handle)
{
    int i;
    for (i = 0; handle && i < MAX_STREAMS; i++)
        if (streams[i].handle == handle) return &streams[i];
    return NULL;
}

static int position(stream_t *s)
{
    double pos = s->base;
    if (s->playing) pos += (now() - s->start) * freq * 4;
    return pos < s->length ? (int)pos : s->length;
}

/* Ends the streams that have played to their end and calls their end syncs, without the lock,
 * since a sync calls back into the engine. */
static void *watch(void *arg)
{
    stream_t ended[MAX_STREAMS];
    int i, n;
    (void)arg;
    for (;;) {
        pthread_mutex_lock(&lock);
        if (!running) break;
        for (i = n = 0; i < MAX_STREAMS; i++) {
            stream_t *s = &streams[i];
            if (s->handle && s->playing && position(s) >= s->length) {
                s->base = s->length;
                s->playing = 0;
                if (s->proc) ended[n++] = *s;
            }
        }
        pthread_mutex_unlock(&lock);
        for (i = 0; i < n; i++) ended[i].proc(ended[i].sync, ended[i].handle, 0, ended[i].user);
        usleep(5000);
    }
    pthread_mutex_unlock(&lock);
    return NULL;
}

int BASS_Init(int device, int frequency, int flags, int win, int clsid)
{
    if (frequency <= 0) return 0;
    pthread_mutex_lock(&lock);
    freq = frequency;
    if (!running) running = pthread_create(&watcher, NULL, watch, NULL) == 0;
    pthread_mutex_unlock(&lock);
    return running;
}

int BASS_SetConfig(int option, int value)
{
    if (option != 0) return 0;
    buffer = value;
    return 1;
}

int BASS_StreamCreateFile(int mem, const char *file, int offset, int length, int flags)
{
    char path[4096];
    FILE *fp;
    long size;
    int i, handle = 0;
    for (i = 0; file[i] && i < (int)sizeof path - 1; i++) path[i] = file[i] == '\\' ? '/' : file[i];
    path[i] = '\0';
    if (!(fp = fopen(path, "rb"))) return 0;
    fseek(fp, 0, SEEK_END);
    size = ftell(fp);
    fclose(fp);
    pthread_mutex_lock(&lock);
    for (i = 0; running && i < MAX_STREAMS; i++) {
        if (streams[i].handle == 0) {
            memset(&streams[i], 0, sizeof streams[i]);
            streams[i].handle = handle = ++last_handle;
            streams[i].length = (int)size;
            break;
        }
    }
    pthread_mutex_unlock(&lock);
    return handle;
}

/* Pauses (play 0), resumes (play 1) or frees (play -1) a stream. */
static int set_state(int handle, int play)
{
    stream_t *s;
    pthread_mutex_lock(&lock);
    if ((s = find(handle)) != NULL) {
        s->base = position(s);
        s->start = now();
        s->playing = play > 0;
        if (play < 0) s->handle = 0;
    }
    pthread_mutex_unlock(&lock);
    return s != NULL;
}

int BASS_ChannelPlay(int handle, int restart)
{
    stream_t *s;
    pthread_mutex_lock(&lock);
    if ((s = find(handle)) != NULL && restart) s->base = 0;
    pthread_mutex_unlock(&lock);
    return set_state(handle, 1);
}

int BASS_ChannelPause(int handle) { return set_state(handle, 0); }
int BASS_ChannelStop(int handle) { return set_state(handle, 0); }
int BASS_StreamFree(int handle) { return set_state(handle, -1); }

int BASS_Stop(void)
{
    int i;
    for (i = 0; i < MAX_STREAMS; i++) set_state(streams[i].handle, 0);
    return 1;
}

int BASS_Free(void)
{
    int i, was_running;
    for (i = 0; i < MAX_STREAMS; i++) set_state(streams[i].handle, -1);
    pthread_mutex_lock(&lock);
    was_running = running;
    running = 0;
    pthread_mutex_unlock(&lock);
    if (was_running) pthread_join(watcher, NULL);
    return was_running;
}

int BASS_ChannelGetPosition(int handle)
{
    stream_t *s;
    int pos = -1;
    pthread_mutex_lock(&lock);
    if ((s = find(handle)) != NULL) pos = position(s);
    pthread_mutex_unlock(&lock);
    return pos;
}

int BASS_ChannelGetLength(int handle)
{
    stream_t *s;
    int length = -1;
    pthread_mutex_lock(&lock);
    if ((s = find(handle)) != NULL) length = s->length;
    pthread_mutex_unlock(&lock);
    return length;
}

int BASS_ChannelSetPosition(int handle, int pos, int poshigh)
{
    stream_t *s;
    int ok = 0;
    pthread_mutex_lock(&lock);
    if ((s = find(handle)) != NULL && poshigh == 0 && pos >= 0 && pos <= s->length) {
        s->base = pos;
        s->start = now();
        ok = 1;
    }
    pthread_mutex_unlock(&lock);
    return ok;
}

int BASS_ChannelSetSync(int handle, int type, int param, int paramhigh, SyncProc proc, int user)
{
    stream_t *s;
    int sync = 0;
    pthread_mutex_lock(&lock);
    if ((s = find(handle)) != NULL && (type & 0xFFFF) == SYNC_END) {
        s->proc = proc;
        s->user = user;
        s->sync = sync = handle;
    }
    pthread_mutex_unlock(&lock);
    return sync;
}
