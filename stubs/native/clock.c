/* Stand-in for the handheld's clock in Windows CE's CoreDll.dll (built as libCoreDll.so for Time):
 * only GetSystemTime and SetSystemTime. Setting never touches this machine's clock: the process
 * keeps its difference from this machine's UTC time, and prints the time it now holds. As on the
 * handheld, a time with a field out of range (an hour of -1, say) sets nothing and answers 0. */
#include <stdint.h>
#include <stdio.h>
#include <time.h>

typedef struct {
    int16_t year, month, day_of_week, day, hour, minute, second, milliseconds;
} systemtime;

static long long offset_ms;

static long long utc_ms(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_REALTIME, &ts);
    return ts.tv_sec * 1000LL + ts.tv_nsec / 1000000;
}

uint32_t GetSystemTime(systemtime *st)
{
    long long ms = utc_ms() + offset_ms;
    time_t seconds = (time_t)(ms / 1000);
    struct tm tm;
    gmtime_r(&seconds, &tm);
    st->year = (int16_t)(tm.tm_year + 1900);
    st->month = (int16_t)(tm.tm_mon + 1);
    st->day_of_week = (int16_t)tm.tm_wday;
    st->day = (int16_t)tm.tm_mday;
    st->hour = (int16_t)tm.tm_hour;
    st->minute = (int16_t)tm.tm_min;
    st->second = (int16_t)tm.tm_sec;
    st->milliseconds = (int16_t)(ms % 1000);
    return 1;
}

uint32_t SetSystemTime(const systemtime *st)
{
    struct tm tm = {
        .tm_year = st->year - 1900, .tm_mon = st->month - 1, .tm_mday = st->day,
        .tm_hour = st->hour, .tm_min = st->minute, .tm_sec = st->second,
    };
    long long wanted = (long long)timegm(&tm) * 1000 + st->milliseconds;
    char text[32];
    time_t seconds;

    /* timegm carries a field out of range into the next; then it was not a valid time */
    if (tm.tm_year != st->year - 1900 || tm.tm_mon != st->month - 1 || tm.tm_mday != st->day ||
        tm.tm_hour != st->hour || tm.tm_min != st->minute || tm.tm_sec != st->second ||
        st->milliseconds < 0 || st->milliseconds > 999)
        return 0;
    offset_ms = wanted - utc_ms();
    seconds = (time_t)(wanted / 1000);
    strftime(text, sizeof text, "%Y-%m-%d %H:%M:%S", gmtime_r(&seconds, &tm));
    printf("SetSystemTime %s UTC\n", text);
    fflush(stdout);
    return 1;
}
