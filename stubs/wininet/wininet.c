/*
 * Stand-in for Windows' wininet.dll: the one function the library calls,
 * InternetCheckConnectionA. It takes the URL's host and port (80 by default, 443 for https),
 * tries a TCP connection and returns nonzero when it connects.
 * Built as libwininet.dll.so beside the programs that send, where Mono looks for "wininet.dll".
 */
#include <netdb.h>
#include <stdio.h>
#include <string.h>
#include <strings.h>
#include <sys/socket.h>
#include <unistd.h>

int InternetCheckConnectionA(const char *url, int flags, int reserved)
{
    char host[256] = "";
    char port[16] = "80";
    const char *start, *end, *colon;
    struct addrinfo hints, *found, *each;
    int connected = 0;

    (void)flags;
    (void)reserved;
    if (url == NULL)
        return 0;
    if (strncasecmp(url, "https://", 8) == 0)
        strcpy(port, "443");
    start = strstr(url, "://");
    start = start ? start + 3 : url;
    end = start + strcspn(start, "/?#");
    colon = memchr(start, ':', (size_t)(end - start));
    if (colon != NULL) {
        snprintf(port, sizeof port, "%.*s", (int)(end - colon - 1), colon + 1);
        end = colon;
    }
    snprintf(host, sizeof host, "%.*s", (int)(end - start), start);
    if (host[0] == '\0')
        return 0;

    memset(&hints, 0, sizeof hints);
    hints.ai_family = AF_UNSPEC;
    hints.ai_socktype = SOCK_STREAM;
    if (getaddrinfo(host, port, &hints, &found) != 0)
        return 0;
    for (each = found; each != NULL && !connected; each = each->ai_next) {
        int fd = socket(each->ai_family, each->ai_socktype, each->ai_protocol);
        if (fd < 0)
            continue;
        connected = connect(fd, each->ai_addr, each->ai_addrlen) == 0;
        close(fd);
    }
    freeaddrinfo(found);
    return connected;
}
