/*
 * Stands in for the kernel32.dll calls the engine and the demos make (libkernel32.so, mapped by the
 * <Assembly>.config files): CreateEvent, SetEvent, CloseHandle, RtlMoveMemory (CopyMemory), GetLocalTime, SetLocalTime.
 * The local clock is this machine's clock plus an offset in milliseconds that SetLocalTime writes to a
 * small file ($K32_CLOCK_FILE, else "localtime.ofs" in the working directory, i.e. one clock per run
 * folder) and GetLocalTime reads. The machine's own clock is never changed.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>

#define EXPORT __attribute__((visibility("default")))

typedef struct { unsigned short wYear, wMonth, wDayOfWeek, wDay, wHour, wMinute, wSecond, wMilliseconds; } SYSTEMTIME;
typedef struct { int magic, manual, state; } EVENT;
#define EV_MAGIC 0x45564e54

EXPORT void *CreateEvent(int security, int manual_reset, int initial_state, const char *name)
{
	EVENT *e = malloc(sizeof *e);
	(void)security; (void)name;
	if (e) { e->magic = EV_MAGIC; e->manual = manual_reset; e->state = initial_state; }
	return e;
}

EXPORT int SetEvent(EVENT *e)
{
	if (!e || e->magic != EV_MAGIC) return 0;
	e->state = 1;
	return 1;
}

EXPORT int CloseHandle(EVENT *e)
{
	if (!e || e->magic != EV_MAGIC) return 0;
	e->magic = 0;
	free(e);
	return 1;
}

EXPORT void RtlMoveMemory(void *dst, const void *src, unsigned n) { memmove(dst, src, n); }

static const char *clock_file(void)
{
	const char *f = getenv("K32_CLOCK_FILE");
	return f && *f ? f : "localtime.ofs";
}

static long long real_ms(void)
{
	struct timespec ts;
	clock_gettime(CLOCK_REALTIME, &ts);
	return ts.tv_sec * 1000LL + ts.tv_nsec / 1000000;
}

EXPORT int GetLocalTime(SYSTEMTIME *st)
{
	long long ofs = 0, ms;
	FILE *fp = fopen(clock_file(), "r");
	time_t t;
	struct tm tm;
	if (fp) { if (fscanf(fp, "%lld", &ofs) != 1) ofs = 0; fclose(fp); }
	ms = real_ms() + ofs;
	t = (time_t)(ms / 1000);
	localtime_r(&t, &tm);
	st->wYear = tm.tm_year + 1900; st->wMonth = tm.tm_mon + 1; st->wDayOfWeek = tm.tm_wday; st->wDay = tm.tm_mday;
	st->wHour = tm.tm_hour; st->wMinute = tm.tm_min; st->wSecond = tm.tm_sec; st->wMilliseconds = ms % 1000;
	return 1;
}

EXPORT int SetLocalTime(const SYSTEMTIME *st)
{
	struct tm tm = { 0 };
	time_t t;
	FILE *fp;
	if (st->wMonth < 1 || st->wMonth > 12 || st->wDay < 1 || st->wDay > 31 || st->wHour > 23 || st->wMinute > 59
	    || st->wSecond > 59 || st->wMilliseconds > 999)
		return 0;
	tm.tm_year = st->wYear - 1900; tm.tm_mon = st->wMonth - 1; tm.tm_mday = st->wDay;
	tm.tm_hour = st->wHour; tm.tm_min = st->wMinute; tm.tm_sec = st->wSecond; tm.tm_isdst = -1;
	if ((t = mktime(&tm)) == (time_t)-1 || !(fp = fopen(clock_file(), "w"))) return 0;
	fprintf(fp, "%lld\n", (long long)t * 1000 + st->wMilliseconds - real_ms());
	fclose(fp);
	return 1;
}
