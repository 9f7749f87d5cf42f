/* Stand-in for USB3105A.dll, the device's DLL: two simulated devices; files, keyboard
   and timing work for real through libc. */
#include <fcntl.h>
#include <string.h>
#include <sys/ioctl.h>
#include <sys/stat.h>
#include <sys/statvfs.h>
#include <termios.h>
#include <time.h>
#include <unistd.h>

/* A device handle is the address of an opened device. */
static struct Dev { unsigned PhysIdx, UserPID, AI, AO, used; } dev[2] = { { 0 }, { 1 } };

#define DEV struct Dev *d = h; if ((d != dev && d != dev + 1) || !d->used) return 0

void *USB3105A_DEV_Create(unsigned i) { return i > 1 ? 0 : (dev[i].used = 1, &dev[i]); }

int USB3105A_DEV_Find(int *lgc, int *phys, int *used, unsigned n, unsigned *found)
{
	unsigned i;
	for (i = 0; i < n && i < 2; i++) {
		lgc[i] = i;
		phys[i] = dev[i].PhysIdx;
		used[i] = dev[i].used;
	}
	*found = i;
	return 1;
}

int USB3105A_DEV_ConfigDialog(void *h) { DEV; return 1; }

#define CAL(P) \
	int USB3105A_##P##_SelfCal(void *h) { DEV; d->P = 1; return 1; } \
	int USB3105A_##P##_IsCaled(void *h, int *c) { DEV; *c = d->P; return 1; }
CAL(AI)
CAL(AO)

#define GETSET(N) \
	int USB3105A_DEV_Get##N(void *h, unsigned *v) { DEV; *v = d->N; return 1; } \
	int USB3105A_DEV_Set##N(void *h, unsigned v) { DEV; d->N = v; return 1; }
GETSET(PhysIdx)
GETSET(UserPID)

int USB3105A_DEV_GetVersion(void *h, unsigned *dll, unsigned *drv, unsigned *fw) { DEV; *dll = *drv = *fw = 256; return 1; }
int USB3105A_DEV_GetSerialNum(void *h, unsigned *v) { DEV; *v = 31050001 + (d - dev); return 1; }
int USB3105A_DEV_GetPowerMode(void *h, unsigned *v) { DEV; *v = 1; return 1; }

/* A file handle is the file descriptor plus one. */
#define FD(h) ((int)(long)(h) - 1)

void *USB3105A_FILE_Create(char *name, int mode)
{
	static const int flags[] = { 0, O_CREAT | O_EXCL, O_CREAT | O_TRUNC, 0, O_CREAT };
	return (void *)(long)(mode < 1 || mode > 4 ? 0 : open(name, O_RDWR | flags[mode], 0666) + 1);
}

unsigned USB3105A_FILE_Read(void *h, void *buf, unsigned n) { ssize_t r = read(FD(h), buf, n); return r < 0 ? 0 : r; }
unsigned USB3105A_FILE_Write(void *h, void *buf, unsigned n) { ssize_t r = write(FD(h), buf, n); return r < 0 ? 0 : r; }

/* The BASEMODE values are SEEK_SET, SEEK_CUR and SEEK_END. */
int USB3105A_FILE_SetOffset(void *h, long long off, unsigned base) { return base < 3 && lseek(FD(h), off, base) >= 0; }

unsigned long long USB3105A_FILE_GetLength(void *h) { struct stat s; return fstat(FD(h), &s) ? 0 : s.st_size; }

unsigned long long USB3105A_FILE_GetDiskFreeBytes(char *path) { struct statvfs s; return statvfs(path, &s) ? 0 : s.f_bavail * s.f_frsize; }
int USB3105A_FILE_Release(void *h) { return close(FD(h)) == 0; }

/* Standard input; a terminal is read key by key, without echo. */
static int key(int wait)
{
	struct termios t = { 0 }, raw;
	int n = 0;
	unsigned char c = 0;
	tcgetattr(0, &t);
	raw = t;
	raw.c_lflag &= ~(ICANON | ECHO);
	tcsetattr(0, TCSANOW, &raw);
	if (wait)
		n = read(0, &c, 1) == 1 ? c : 0;
	else if (ioctl(0, FIONREAD, &n))
		n = 0;
	tcsetattr(0, TCSANOW, &t);
	return n;
}

int USB3105A_AUX_kbhit(void) { return key(0) > 0; }
unsigned char USB3105A_AUX_getch(void) { return key(1); }

int USB3105A_AUX_DelayTime(unsigned us)
{
	struct timespec t = { us / 1000000, us % 1000000 * 1000L };
	while (nanosleep(&t, &t))
		;
	return 1;
}

/* Nanoseconds in each UNIT_TYPE; AUTO takes the largest giving 1 or more. */
static const double unitNs[] = { 1, 1e3, 1e6, 1e9, 6e10, 3.6e12, 8.64e13 };
static const char *unitName[] = { "ns", "us", "ms", "s", "m", "h", "d" };

double USB3105A_AUX_GetCPUTime(int unit, int *retUnit, char *name)
{
	struct timespec t;
	clock_gettime(CLOCK_MONOTONIC, &t);
	double ns = t.tv_sec * 1e9 + t.tv_nsec;
	if (unit == 7)
		for (unit = 6; unit > 0 && ns < unitNs[unit]; unit--)
			;
	if (unit < 0 || unit > 6)
		return 0;
	*retUnit = unit;
	strcpy(name, unitName[unit]);
	return ns / unitNs[unit];
}
