/* Stand-in for the Windows DLLs Easys calls through P/Invoke (kernel32, winmm, shell32).
   Mapped by the <dllmap> entries of 001_Easy/src/app.config (Easy.exe.config) under Mono.
   Exports: Beep, GetShortPathNameA, GetDriveTypeA, GetDiskFreeSpaceEx(A/W), mciSendStringA,
   waveOutGetNumDevs, SHFormatDrive. MCI: open/status/play/stop/close/record/save, played with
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
static struct timespec recstart;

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
    fclose(fp);
    if (n < 44 || memcmp(h, "RIFF", 4) || memcmp(h + 8, "WAVE", 4)) return 0;
    long ch = h[22] | h[23] << 8, bps = h[34] | h[35] << 8;
    long bytes = h[28] | h[29] << 8 | h[30] << 16 | (long)h[31] << 24;
    long data = h[40] | h[41] << 8 | h[42] << 16 | (long)h[43] << 24;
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
    if (*p > 0) { kill(*p, SIGTERM); waitpid(*p, NULL, 0); }
    *p = 0;
}

static char opened[4096];

int64_t mciSendStringA(const char *cmd, char *ret, int64_t len, int64_t cb)
{
    char c[4096], *arg;
    (void)cb;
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
        if (access("/dev/snd", F_OK) == 0) recorder = run(a);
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
            clock_gettime(CLOCK_MONOTONIC, &t);
            silentwav(f, ((t.tv_sec - recstart.tv_sec) * 1000 + (t.tv_nsec - recstart.tv_nsec) / 1000000) * 441 / 10 & ~1L);
        }
        if (in) { fclose(in); remove(wavfile); }
        return 0;
    }
    if (!strcasecmp(c, "close")) { halt(&player); halt(&recorder); *opened = 0; return 0; }
    reply(ret, len, 0);
    return 0;
}
