/*
 * Stand-in for Windows' iphlpapi.dll, built as libiphlpapi.so, which Mono loads for
 * "iphlpapi.dll". Only SendARP: it answers from this machine's neighbour table (/proc/net/arp)
 * and sends no request of its own.
 */
#include <arpa/inet.h>
#include <stdio.h>
#include <string.h>

#define ERROR_BAD_NET_NAME 67
#define ERROR_INVALID_PARAMETER 87

/* destIp holds the address in network byte order; returns 0 and the 6 bytes when it is there. */
int SendARP(unsigned int destIp, unsigned int srcIp, unsigned char *macAddr, unsigned int *macLen)
{
    struct in_addr dest = { .s_addr = destIp };
    char line[256], ip[64], hw[64];
    unsigned int flags, b[6];
    int found = 0;
    if (!macAddr || !macLen || *macLen < 6)
        return ERROR_INVALID_PARAMETER;
    FILE *f = fopen("/proc/net/arp", "r");
    if (!f)
        return ERROR_BAD_NET_NAME;
    fgets(line, sizeof line, f);
    while (!found && fgets(line, sizeof line, f))
        /* Flags 0x2 (ATF_COM) marks a completed entry; incomplete ones carry a zero address. */
        if (sscanf(line, "%63s %*s %x %63s", ip, &flags, hw) == 3 && (flags & 0x2) &&
            strcmp(ip, inet_ntoa(dest)) == 0 &&
            sscanf(hw, "%x:%x:%x:%x:%x:%x", &b[0], &b[1], &b[2], &b[3], &b[4], &b[5]) == 6) {
            for (int i = 0; i < 6; i++)
                macAddr[i] = (unsigned char)b[i];
            *macLen = 6;
            found = 1;
        }
    fclose(f);
    return found ? 0 : ERROR_BAD_NET_NAME;
}
