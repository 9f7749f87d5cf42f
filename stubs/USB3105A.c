/* Stand-in for USB3105A.dll, the USB3105A device's DLL, which can't be had here: two
   simulated devices held in memory; files, keyboard and timing work for real through libc.
   Only the calls that src/USB3105ARSV.vb declares. gcc builds it as USB3105A.dll.so. */
#include <errno.h>
#include <fcntl.h>
#include <stdint.h>
#include <string.h>
#include <sys/ioctl.h>
#include <sys/stat.h>
#include <sys/statvfs.h>
#include <termios.h>
#include <time.h>
#include <unistd.h>

/* Keyboard, on standard input; a terminal is read key by key, without echo. */
static int key(int wait)
{
	struct termios t, raw;
	int tty = tcgetattr(0, &t) == 0, n = 0;
	unsigned char c = 0;
	if (tty) {
		raw = t;
		raw.c_lflag &= ~(ICANON | ECHO);
		raw.c_cc[VMIN] = 1;
		raw.c_cc[VTIME] = 0;
		tcsetattr(0, TCSANOW, &raw);
	}
	if (wait)
		n = read(0, &c, 1) == 1 ? c : 0;
	else if (ioctl(0, FIONREAD, &n) != 0)
		n = 0;
	if (tty)
		tcsetattr(0, TCSANOW, &t);
	return n;
}

int USB3105A_AUX_kbhit(void) { return key(0) > 0; }
unsigned char USB3105A_AUX_getch(void) { return key(1); }

int USB3105A_AUX_DelayTime(unsigned us)
{
	struct timespec t = { us / 1000000, us % 1000000 * 1000L };
	while (nanosleep(&t, &t) != 0 && errno == EINTR)
		;
	return 1;
}

/* Nanoseconds in each UNIT_TYPE, ns to d. */
static const double unitNs[] = { 1, 1e3, 1e6, 1e9, 6e10, 3.6e12, 8.64e13 };
static const char *unitName[] = { "ns", "us", "ms", "s", "m", "h", "d" };

double USB3105A_AUX_GetCPUTime(int unit, int *retUnit, char *name)
{
	struct timespec t;
	double ns;
	clock_gettime(CLOCK_MONOTONIC, &t);
	ns = t.tv_sec * 1e9 + t.tv_nsec;
	if (unit == 7)
		for (unit = 6; unit > 0 && ns < unitNs[unit]; unit--)
			;
	if (unit < 0 || unit > 6)
		return 0;
	*retUnit = unit;
	strcpy(name, unitName[unit]);
	return ns / unitNs[unit];
}
