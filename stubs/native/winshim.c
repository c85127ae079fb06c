/* Stand-in for the Windows DLLs Easys calls through P/Invoke (kernel32, winmm, shell32).
   Mapped by the <dllmap> entries of 001_Easy/src/app.config (Easy.exe.config) under Mono.
   Exports: Beep, GetShortPathNameA, GetDriveTypeA, GetDiskFreeSpaceEx(A/W), mciSendStringA,
   waveOutGetNumDevs, SHFormatDrive. MCI: open/status/play/stop/close/record/pause/resume/save, played with
   ffplay and recorded with arecord where there is a sound card (/dev/snd); without one (ALSA's null
   device gives its frames at no pace, not silent) or without arecord, a silent WAV as long as the
   recording is saved.
   The CD/DVD drive (a device): preloaded (LD_PRELOAD), statfs reports the folder EASYS_BURNER_DIR, a
   mount point, as an ISO 9660 disc, so Mono lists it as DriveType.CDRom; GetDriveTypeA says 5 for it.
   Build: gcc -shared -fPIC -o libwinshim.so winshim.c */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <limits.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <stdint.h>
#include <unistd.h>
#include <signal.h>
#include <sys/stat.h>
#include <sys/statvfs.h>
#include <sys/vfs.h>
#include <sys/wait.h>
#include <time.h>

static char wavfile[64];
static pid_t player, recorder;
static struct timespec recstart, pausestart;
static int recording, paused;

static void unixpath(char *s) { for (; *s; s++) if (*s == '\\') *s = '/'; }

int Beep(int freq, int ms) { (void)freq; usleep(ms * 1000); return 1; }

int GetShortPathNameA(const char *lng, char *shrt, int len)
{
    int n = (int)strlen(lng);
    if (n >= len) return n + 1;
    memcpy(shrt, lng, n + 1);
    return n;
}

static int isdisc(const char *p)
{
    const char *d = getenv("EASYS_BURNER_DIR");
    char a[PATH_MAX], b[PATH_MAX];
    return d && *d && realpath(d, a) && realpath(p, b) && strcmp(a, b) == 0;
}

int statfs(const char *p, struct statfs *s)
{
    static int (*real)(const char *, struct statfs *);
    if (!real) real = (int (*)(const char *, struct statfs *))dlsym(RTLD_NEXT, "statfs");
    int r = real(p, s);
    if (r == 0 && isdisc(p)) s->f_type = 0x9660; /* ISOFS_SUPER_MAGIC */
    return r;
}

int GetDriveTypeA(char *root)
{
    struct stat st;
    char p[4096];
    snprintf(p, sizeof p, "%s", root);
    unixpath(p);
    if (stat(p, &st) != 0) return 1; /* DRIVE_NO_ROOT_DIR */
    return isdisc(p) ? 5 : 3;        /* DRIVE_CDROM : DRIVE_FIXED */
}

static int freespace(const char *dir, uint64_t *avail, uint64_t *total, uint64_t *fre)
{
    struct statvfs s;
    char p[4096];
    snprintf(p, sizeof p, "%s", dir);
    unixpath(p);
    if (statvfs(p, &s) != 0) return 0;
    if (avail) *avail = (uint64_t)s.f_bavail * s.f_frsize;
    if (total) *total = (uint64_t)s.f_blocks * s.f_frsize;
    if (fre) *fre = (uint64_t)s.f_bfree * s.f_frsize;
    return 1;
}
int GetDiskFreeSpaceEx(const char *d, uint64_t *a, uint64_t *t, uint64_t *f) { return freespace(d, a, t, f); }
int GetDiskFreeSpaceExA(const char *d, uint64_t *a, uint64_t *t, uint64_t *f) { return freespace(d, a, t, f); }
int GetDiskFreeSpaceExW(const uint16_t *w, uint64_t *a, uint64_t *t, uint64_t *f)
{
    char p[4096];
    int i = 0;
    for (; w[i] && i < 4095; i++) p[i] = w[i] < 128 ? (char)w[i] : '?';
    p[i] = 0;
    return freespace(p, a, t, f);
}

int64_t waveOutGetNumDevs(void) { return 1; }
int64_t SHFormatDrive(int64_t h, int64_t d, int64_t c, int64_t t) { (void)h; (void)d; (void)c; (void)t; return -1; }

static void reply(char *ret, int64_t len, long v)
{
    if (ret && (int)len > 0) snprintf(ret, (size_t)(int)len, "%ld", v);
}

/* Length in ms and format fields of a PCM WAV file, from its header. */
static long wavinfo(const char *f, const char *what)
{
    unsigned char h[44];
    FILE *fp = fopen(f, "rb");
    if (!fp) return 0;
    size_t n = fread(h, 1, 44, fp);
    if (n < 44 || memcmp(h, "RIFF", 4) || memcmp(h + 8, "WAVE", 4)) { fclose(fp); return 0; }
    long ch = h[22] | h[23] << 8, bps = h[34] | h[35] << 8;
    long bytes = h[28] | h[29] << 8 | h[30] << 16 | (long)h[31] << 24;
    /* the "data" chunk need not follow "fmt " at once: ffmpeg writes a LIST chunk between */
    long data = 0, at = 12, k;
    while (!fseek(fp, at, SEEK_SET) && fread(h, 1, 8, fp) == 8) {
        k = h[4] | h[5] << 8 | h[6] << 16 | (long)h[7] << 24;
        if (!memcmp(h, "data", 4)) { data = k; break; }
        at += 8 + k + (k & 1);
    }
    fclose(fp);
    if (!strcmp(what, "channels")) return ch;
    if (!strcmp(what, "bitspersample")) return bps;
    if (!strcmp(what, "bytespersec")) return bytes;
    return bytes ? data * 1000 / bytes : 0;
}

static void silentwav(const char *f, long n) /* n bytes of silence: 22050 Hz, mono, 16 bit */
{
    unsigned char h[44] = "RIFF\0\0\0\0WAVEfmt \x10\0\0\0\x01\0\x01\0\x22\x56\0\0\x44\xac\0\0\x02\0\x10\0data\0\0\0\0";
    for (int i = 0; i < 4; i++) { h[4 + i] = (unsigned char)((n + 36) >> 8 * i); h[40 + i] = (unsigned char)(n >> 8 * i); }
    FILE *fp = fopen(f, "wb");
    if (fp) { fwrite(h, 1, 44, fp); if (n > 0) { fseek(fp, 43 + n, SEEK_SET); fputc(0, fp); } fclose(fp); }
}

static pid_t run(char *const argv[])
{
    pid_t p = fork();
    if (p == 0) {
        freopen("/dev/null", "w", stderr);
        execvp(argv[0], argv);
        _exit(127);
    }
    return p;
}

static void halt(pid_t *p)
{
    if (*p > 0) { kill(*p, SIGTERM); kill(*p, SIGCONT); waitpid(*p, NULL, 0); }
    *p = 0;
}

/* The audio CD (MCI cdaudio): the disc is the folder EASYS_BURNER_DIR, its audio files in name order are the
   tracks. Positions are milliseconds, track 1 starting at 2000 (the lead-in); play hands the tracks from the
   position on to ffplay, stop goes back to the start, a position off the disc (play from -1) is its end. */
#include <dirent.h>
#include <time.h>

static char cdfile[99][PATH_MAX];
static long cdlen[99], cdpos = 2000, cdsince; /* track lengths, the position, when playing began (0: stopped) */
static int cdtracks, cdopen;
static pid_t cdplayer;

static long clockms(void) { struct timespec t; clock_gettime(CLOCK_MONOTONIC, &t); return t.tv_sec * 1000L + t.tv_nsec / 1000000 + 1; }
static long cdstart(int k) { long s = 2000; for (int i = 1; i < k; i++) s += cdlen[i - 1]; return s; } /* of track k */
static long cdnow(void) { long p = cdsince ? cdpos + clockms() - cdsince : cdpos; return p < cdstart(cdtracks + 1) ? p : cdstart(cdtracks + 1); }
static int cdtrack(long p) { int k = 1; while (k < cdtracks && p >= cdstart(k + 1)) k++; return cdtracks ? k : 0; }

static long audiolen(const char *f) /* ms of the audio in f, 0 when it holds none (ffprobe) */
{
    int fd[2];
    char b[64] = "";
    long s = 0, us = 0;
    pid_t p;
    if (pipe(fd)) return 0;
    if ((p = fork()) == 0) {
        dup2(fd[1], 1);
        close(fd[0]);
        freopen("/dev/null", "w", stderr);
        execlp("ffprobe", "ffprobe", "-v", "error", "-select_streams", "a:0", "-show_entries", "stream=duration", "-of", "csv=p=0", f, (char *)NULL);
        _exit(127);
    }
    close(fd[1]);
    if (read(fd[0], b, sizeof b - 1) <= 0) *b = 0;
    close(fd[0]);
    waitpid(p, NULL, 0);
    return sscanf(b, "%ld.%6ld", &s, &us) > 0 ? s * 1000 + us / 1000 : 0;
}

static void cdhalt(void)
{
    cdpos = cdnow();
    cdsince = 0;
    if (cdplayer > 0) { kill(-cdplayer, SIGTERM); waitpid(cdplayer, NULL, 0); }
    cdplayer = 0;
}

static void cdplay(long at)
{
    char *a[104] = {"sh", "-c", "o=$1; shift; for f; do ffplay -nodisp -autoexit -loglevel quiet -ss $o \"$f\"; o=0; done", "sh"}, from[32];
    int k = cdtrack(at), n = 4;
    long o = at > cdstart(k) ? at - cdstart(k) : 0;
    cdhalt();
    cdpos = at < 0 || at >= cdstart(cdtracks + 1) ? cdstart(cdtracks + 1) : at;
    if (cdpos == cdstart(cdtracks + 1)) return;
    snprintf(from, sizeof from, "%ld.%03ld", o / 1000, o % 1000);
    a[n++] = from;
    for (; k <= cdtracks; k++) a[n++] = cdfile[k - 1];
    a[n] = NULL;
    if ((cdplayer = fork()) == 0) {
        setpgid(0, 0);
        freopen("/dev/null", "w", stderr);
        execvp("sh", a);
        _exit(127);
    }
    cdsince = clockms();
}

static int64_t cdaudio(const char *cmd, char *ret, int64_t len)
{
    const char *t, *d = getenv("EASYS_BURNER_DIR");
    if (!strncasecmp(cmd, "open", 4) && !cdopen) {
        struct dirent **e;
        int n = d && *d ? scandir(d, &e, NULL, alphasort) : -1;
        for (int i = 0; i < n; i++) {
            if (cdtracks < 99) {
                snprintf(cdfile[cdtracks], PATH_MAX, "%s/%s", d, e[i]->d_name);
                if ((cdlen[cdtracks] = audiolen(cdfile[cdtracks])) > 0) cdtracks++;
            }
            free(e[i]);
        }
        if (n >= 0) free(e);
        cdopen = 1;
        cdpos = 2000;
    } else if (!strncasecmp(cmd, "status", 6)) {
        if (strstr(cmd, "number of tracks")) reply(ret, len, cdtracks);
        else if (strstr(cmd, "current track")) reply(ret, len, cdtrack(cdnow()));
        else if ((t = strstr(cmd, "position track"))) reply(ret, len, atoi(t + 14) >= 1 && atoi(t + 14) <= cdtracks ? cdstart(atoi(t + 14)) : 0);
        else if (strstr(cmd, "position")) reply(ret, len, cdnow());
        else reply(ret, len, 0);
    } else if (!strncasecmp(cmd, "play", 4)) cdplay((t = strstr(cmd, " from ")) ? atol(t + 6) : cdnow());
    else if (!strncasecmp(cmd, "resume", 6)) cdplay(cdpos);
    else if (!strncasecmp(cmd, "pause", 5)) cdhalt();
    else if (!strncasecmp(cmd, "stop", 4)) { cdhalt(); cdpos = 2000; }
    else if (!strncasecmp(cmd, "close", 5)) { cdhalt(); cdopen = cdtracks = 0; cdpos = 2000; }
    return 0;
}

static char opened[4096];

uint32_t mciSendStringA(const char *cmd, char *ret, uint32_t len, void *cb)
{
    char c[4096], *arg;
    (void)cb;
    if (cmd && strstr(cmd, "cdaudio")) return cdaudio(cmd, ret, len);
    snprintf(c, sizeof c, "%s", cmd ? cmd : "");
    arg = strchr(c, ' ');
    if (arg) *arg++ = 0; else arg = c + strlen(c);
    if (!strcasecmp(c, "open")) {
        char *t = strstr(arg, " type ");
        if (!t) t = strstr(arg, " alias ");
        if (t) *t = 0;
        if (*arg == '"') { arg++; if (arg[strlen(arg) - 1] == '"') arg[strlen(arg) - 1] = 0; }
        if (strcasecmp(arg, "new")) { unixpath(arg); snprintf(opened, sizeof opened, "%s", arg); }
        return 0;
    }
    if (!strcasecmp(c, "status")) {
        char *w = strrchr(arg, ' ');
        if (!strstr(arg, "cdaudio")) reply(ret, len, w ? wavinfo(opened, w + 1) : 0);
        else reply(ret, len, 0);
        return 0;
    }
    if (!strcasecmp(c, "play")) {
        char *a[] = {"ffplay", "-nodisp", "-autoexit", "-loglevel", "quiet", opened, NULL};
        halt(&player);
        if (*opened) player = run(a);
        return 0;
    }
    if (!strcasecmp(c, "record")) {
        snprintf(wavfile, sizeof wavfile, "/tmp/winshim-%d.wav", (int)getpid());
        char *a[] = {"arecord", "-q", "-f", "cd", "-t", "wav", wavfile, NULL};
        halt(&recorder);
        remove(wavfile);
        clock_gettime(CLOCK_MONOTONIC, &recstart);
        recording = 1; paused = 0;
        if (access("/dev/snd", F_OK) == 0) recorder = run(a);
        return 0;
    }
    if (!strcasecmp(c, "pause") && recording && !paused) {
        clock_gettime(CLOCK_MONOTONIC, &pausestart);
        paused = 1;
        if (recorder > 0) kill(recorder, SIGSTOP);
        return 0;
    }
    if (!strcasecmp(c, "resume") && recording && paused) {
        struct timespec t;
        clock_gettime(CLOCK_MONOTONIC, &t);
        recstart.tv_sec += t.tv_sec - pausestart.tv_sec;   /* the paused time is not recorded */
        recstart.tv_nsec += t.tv_nsec - pausestart.tv_nsec;
        paused = 0;
        if (recorder > 0) kill(recorder, SIGCONT);
        return 0;
    }
    if (!strcasecmp(c, "stop")) { halt(&player); halt(&recorder); return 0; }
    if (!strcasecmp(c, "save")) {
        char *f = strchr(arg, ' ');
        if (!f) return 0;
        f++;
        unixpath(f);
        halt(&recorder);
        FILE *in = *wavfile ? fopen(wavfile, "rb") : NULL, *out;
        if (in && (out = fopen(f, "wb"))) {
            char b[65536];
            size_t n;
            while ((n = fread(b, 1, sizeof b, in)) > 0) fwrite(b, 1, n, out);
            fclose(out);
        } else {
            struct timespec t;
            if (paused) t = pausestart; else clock_gettime(CLOCK_MONOTONIC, &t);
            silentwav(f, ((t.tv_sec - recstart.tv_sec) * 1000 + (t.tv_nsec - recstart.tv_nsec) / 1000000) * 441 / 10 & ~1L);
        }
        if (in) { fclose(in); remove(wavfile); }
        recording = paused = 0;
        return 0;
    }
    if (!strcasecmp(c, "close")) { halt(&player); halt(&recorder); *opened = 0; return 0; }
    reply(ret, len, 0);
    return 0;
}
