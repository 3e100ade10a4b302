/* Stand-in for the RBR game, started under the game's process name (GameTelemetry matches the
 * name of the running executable):
 *   gcc -o RichardBurnsRally_SSE rbr-game.c && ./RichardBurnsRally_SSE <port> <values file>
 * 50 times a second it sends a UDPPacket (RBR_GamePlugin/src/UDPPacket.cs: floats m1..m100, then
 * 400 bytes of data) to 127.0.0.1:<port>, its m fields set from lines like "m1=2.5" in the values
 * file (the others 0). The file is read again before every packet, so editing it changes the
 * telemetry. Runs until it is stopped. */
#include <arpa/inet.h>
#include <stdio.h>
#include <stdlib.h>
#include <unistd.h>

struct UDPPacket { float m[100]; unsigned char data[400]; };

int main(int argc, char **argv)
{
    struct sockaddr_in to = { .sin_family = AF_INET, .sin_port = htons(atoi(argv[1])), .sin_addr.s_addr = htonl(INADDR_LOOPBACK) };
    int sock = socket(AF_INET, SOCK_DGRAM, 0);
    for (;;) {
        struct UDPPacket packet = { 0 };
        char line[128];
        int i;
        float v;
        FILE *f = fopen(argv[2], "r");
        while (f && fgets(line, sizeof line, f))
            if (sscanf(line, "m%d=%f", &i, &v) == 2 && i >= 1 && i <= 100)
                packet.m[i - 1] = v;
        if (f) fclose(f);
        sendto(sock, &packet, sizeof packet, 0, (struct sockaddr *)&to, sizeof to);
        usleep(20000);
    }
}
