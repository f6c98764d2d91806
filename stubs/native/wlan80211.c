/* Stand-in for the handheld radio's 80211API.dll (built as lib80211API.so for Intermec80211API):
 * only the calls the Status view makes, answered for this machine's first network interface that
 * is up and not loopback. 0 is success. */
#include <arpa/inet.h>
#include <ifaddrs.h>
#include <net/if.h>
#include <netinet/in.h>
#include <stdint.h>
#include <stdio.h>
#include <string.h>

#define ERR_QUERY_FAILED 0xC0000004u
#define TEXT_SIZE 64 /* the Status view's StringBuilder holds 64 characters */

/* Copies the interface's name, and its IPv4 address where ip is given; 0 when there is none. */
static int first_interface(char *name, char *ip)
{
    struct ifaddrs *all, *a;
    int found = 0;

    if (getifaddrs(&all) != 0)
        return 0;
    for (a = all; a; a = a->ifa_next)
        if ((a->ifa_flags & IFF_UP) && !(a->ifa_flags & IFF_LOOPBACK)) {
            snprintf(name, IF_NAMESIZE, "%s", a->ifa_name);
            found = 1;
            break;
        }
    if (found && ip) {
        found = 0;
        for (a = all; a; a = a->ifa_next)
            if (a->ifa_addr && a->ifa_addr->sa_family == AF_INET && strcmp(a->ifa_name, name) == 0) {
                inet_ntop(AF_INET, &((struct sockaddr_in *)a->ifa_addr)->sin_addr, ip, TEXT_SIZE);
                found = 1;
                break;
            }
    }
    freeifaddrs(all);
    return found;
}

/* Reads the first line of /sys/class/net/<name>/<file>. */
static int read_sys(const char *name, const char *file, char *text)
{
    char path[128];
    FILE *f;
    int ok;

    snprintf(path, sizeof path, "/sys/class/net/%s/%s", name, file);
    if (!(f = fopen(path, "r")))
        return 0;
    ok = fgets(text, TEXT_SIZE, f) != NULL;
    fclose(f);
    text[strcspn(text, "\n")] = '\0';
    return ok;
}

uint32_t GetSSID(char *ssid)
{
    return first_interface(ssid, NULL) ? 0 : ERR_QUERY_FAILED;
}

uint32_t GetLinkSpeed(int *speed)
{
    char name[IF_NAMESIZE], text[TEXT_SIZE];
    int mbits;

    if (!first_interface(name, NULL) || !read_sys(name, "speed", text) ||
        sscanf(text, "%d", &mbits) != 1 || mbits <= 0)
        return ERR_QUERY_FAILED;
    *speed = mbits;
    return 0;
}

uint32_t GetMac(char *mac)
{
    char name[IF_NAMESIZE];

    return first_interface(name, NULL) && read_sys(name, "address", mac) ? 0 : ERR_QUERY_FAILED;
}

uint32_t GetRadioIpAddress(char *ip)
{
    char name[IF_NAMESIZE];

    return first_interface(name, ip) ? 0 : ERR_QUERY_FAILED;
}

uint32_t RenewDHCP(void)
{
    return 0;
}
