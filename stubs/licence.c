/*
 * Stands in for the licence DLLs (libPrilavelRegDll-64.so; CYVADOR.dll.config maps PrilavelRegDll-64.dll,
 * DshLockDll-64.dll and PrilavelLockDll.dll to it). This machine has no product key: the lock-key checks
 * and the product registry check always refuse. The trial registry answers "no trial registered" until a
 * test registers one with PRILAVEL_TestRegisterTrial (no product code calls it); the registration is a file
 * named by $PRILAVEL_TRIAL_FILE, which child processes of the test inherit.
 */
#include <stdio.h>
#include <stdlib.h>
#include <time.h>
#include <unistd.h>

#define EXPORT __attribute__((visibility("default")))

EXPORT int DshInit_LockStar(char *err) { (void)err; return -1; }
EXPORT int DshCheckLockKey(int index, char *err) { (void)index; (void)err; return -1; }
EXPORT int PRILAVEL_CheckRegistry(int index, char *s) { (void)index; (void)s; return -1; }

static long day_of(time_t t)                 /* local calendar day number */
{
	struct tm tm;
	localtime_r(&t, &tm);
	return (long)(timegm(&tm) / 86400);
}

/* start day of the trial registered for index, or -1 */
static long trial_start(int index)
{
	const char *f = getenv("PRILAVEL_TRIAL_FILE");
	FILE *fp;
	int ix;
	long start;
	if (!f || !*f || !(fp = fopen(f, "r"))) return -1;
	if (fscanf(fp, "%d %ld", &ix, &start) != 2 || ix != index) start = -1;
	fclose(fp);
	return start;
}

EXPORT int PrilavelExamineTrialRegistry(int index) { return trial_start(index) < 0 ? -1 : 0; }

/* 0 = within the trial period, 1 = period over, -1 = no trial registered; end writes the last day */
EXPORT int PRILAVEL_CheckTrialRegistry(int index, int days, char *end)
{
	long start = trial_start(index);
	time_t e;
	struct tm tm;
	if (end) end[0] = 0;
	if (start < 0) return -1;
	e = (time_t)(start + days) * 86400;
	gmtime_r(&e, &tm);
	if (end) strftime(end, 64, "%Y-%m-%d", &tm);
	return day_of(time(NULL)) > start + days ? 1 : 0;
}

/* Test-only: registers a trial of product index that began days_ago days ago. Returns 0, or -1. */
EXPORT int PRILAVEL_TestRegisterTrial(int index, int days_ago)
{
	char path[512];
	const char *f = getenv("PRILAVEL_TRIAL_FILE"), *tmp = getenv("TMPDIR");
	FILE *fp;
	if (!f || !*f) {
		snprintf(path, sizeof path, "%s/prilavel-trial-%d", tmp && *tmp ? tmp : "/tmp", (int)getpid());
		setenv("PRILAVEL_TRIAL_FILE", path, 1);
		f = path;
	}
	if (!(fp = fopen(f, "w"))) return -1;
	fprintf(fp, "%d %ld\n", index, day_of(time(NULL)) - days_ago);
	fclose(fp);
	return 0;
}

/* Test-only: removes the registration again. */
EXPORT void PRILAVEL_TestClearTrial(void)
{
	const char *f = getenv("PRILAVEL_TRIAL_FILE");
	if (f && *f) unlink(f);
	unsetenv("PRILAVEL_TRIAL_FILE");
}
