/* Stand-in for Windows CE's icmp.dll (built as libicmp.so and libICMP.so for PingIP): only
 * IcmpCreateFile, IcmpSendEcho and IcmpCloseHandle. The handle is a raw socket (root), open until
 * it is closed; each echo is a real ICMP echo through it. An echo that cannot be sent answers 0
 * and leaves the reply as it was, which the caller may not read then. */
#include <arpa/inet.h>
#include <netinet/ip.h>
#include <netinet/ip_icmp.h>
#include <poll.h>
#include <stdint.h>
#include <string.h>
#include <sys/socket.h>
#include <time.h>
#include <unistd.h>

#define IP_SUCCESS 0
#define IP_REQ_TIMED_OUT 11010

typedef struct {
    uint8_t ttl, tos, flags;
    int32_t options_size;
    char options_data[128];
} ip_option_information;

typedef struct {
    uint32_t address;
    int32_t status;
    int32_t round_trip_time;
    int16_t data_size;
    int16_t reserved;
    int32_t data;
    ip_option_information options;
} ip_echo_reply;

static long now_ms(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return ts.tv_sec * 1000L + ts.tv_nsec / 1000000L;
}

static uint16_t checksum(const uint8_t *data, int len)
{
    uint32_t sum = 0;
    for (int i = 0; i + 1 < len; i += 2)
        sum += (uint32_t)data[i] | (uint32_t)data[i + 1] << 8;
    if (len & 1)
        sum += data[len - 1];
    while (sum >> 16)
        sum = (sum & 0xffff) + (sum >> 16);
    return (uint16_t)~sum;
}

/* -1, INVALID_HANDLE_VALUE, when the socket cannot be opened. */
int IcmpCreateFile(void)
{
    return socket(AF_INET, SOCK_RAW, IPPROTO_ICMP);
}

int IcmpCloseHandle(int handle)
{
    return close(handle) == 0;
}

int IcmpSendEcho(int handle, uint32_t dest, const char *request, int16_t request_size,
                 ip_option_information *options, ip_echo_reply *reply, int reply_size, int timeout)
{
    static uint16_t sequence;
    uint8_t packet[sizeof(struct icmphdr) + 1024];
    uint8_t answer[2048];
    struct sockaddr_in to = { .sin_family = AF_INET, .sin_addr.s_addr = dest };
    int size = request_size < 0 ? 0 : request_size > 1024 ? 1024 : request_size;
    struct icmphdr *echo = (struct icmphdr *)packet;
    uint16_t id = (uint16_t)getpid();
    int fd = handle, ttl = options->ttl;
    long start, left;

    (void)reply_size;
    memset(packet, 0, sizeof packet);
    echo->type = ICMP_ECHO;
    echo->un.echo.id = htons(id);
    echo->un.echo.sequence = htons(++sequence);
    memcpy(packet + sizeof *echo, request, size);
    echo->checksum = checksum(packet, sizeof *echo + size);

    if (ttl > 0)
        setsockopt(fd, IPPROTO_IP, IP_TTL, &ttl, sizeof ttl);
    start = now_ms();
    if (sendto(fd, packet, sizeof *echo + size, 0, (struct sockaddr *)&to, sizeof to) < 0)
        return 0;
    memset(reply, 0, sizeof *reply);
    reply->status = IP_REQ_TIMED_OUT;
    while ((left = timeout - (now_ms() - start)) > 0) {
        struct pollfd pfd = { .fd = fd, .events = POLLIN };
        struct sockaddr_in from;
        socklen_t from_len = sizeof from;
        ssize_t n;
        if (poll(&pfd, 1, (int)left) <= 0)
            break;
        n = recvfrom(fd, answer, sizeof answer, 0, (struct sockaddr *)&from, &from_len);
        if (n < (ssize_t)sizeof(struct iphdr))
            continue;
        int header = ((struct iphdr *)answer)->ihl * 4;
        struct icmphdr *got = (struct icmphdr *)(answer + header);
        if (n < header + (ssize_t)sizeof *got || got->type != ICMP_ECHOREPLY ||
            got->un.echo.id != echo->un.echo.id || got->un.echo.sequence != echo->un.echo.sequence)
            continue;
        reply->address = from.sin_addr.s_addr;
        reply->status = IP_SUCCESS;
        reply->round_trip_time = (int32_t)(now_ms() - start);
        reply->data_size = (int16_t)(n - header - sizeof *got);
        reply->options.ttl = ((struct iphdr *)answer)->ttl;
        break;
    }
    return reply->status == IP_SUCCESS;
}
