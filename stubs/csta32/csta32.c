/*
 * Stand-in for the TSAPI client library csta32.dll, through which clsTSAPI reaches the telephony server
 * (a Windows library of the telephony vendor that can't be had here). It is C because the program binds it
 * with `Declare ... Lib "csta32.dll"`, which only a native library satisfies: built as libcsta32.so beside
 * SolvoLio.exe, Mono loads it for "csta32.dll". It does no telephony: each request goes over TCP to the
 * telephone-system stand-in (stubs/BSServer/PhoneSystem.vb), and the events that come back are laid out for
 * acsGetEventPoll as CSTA event structures, at the offsets that BufferAnalyse reads.
 * Its own setting, as the real library has its own configuration: the environment variable CSTA32_SERVER
 * ("host:port", default 127.0.0.1:2555) names the telephone system.
 *
 * Wire protocol, one text line per message, fields separated by '|':
 *   request  (library -> system): <invokeID>|<service>|<arg>|...      e.g. 5|MakeCall|201|202
 *            a connection argument is <callID>:<device>; the service is the csta/acs function's name
 *            without its prefix (OpenStream, MonitorDevice, SnapshotDevice, MakeCall, AnswerCall, ...).
 *   event    (system -> library): <eventClass>|<eventType>|<invokeID or monitorCrossRefID>|<item>|...
 *            the items follow one another from byte 13 of the event, each as its CSTA type:
 *            c<callID>:<device>  ConnectionID_t (72 bytes)   d<device>  ExtendedDeviceID_t (72 bytes)
 *            i<number>           a 4-byte integer
 * The buffers go back to Mono through UTF-8, so the system sends only values whose bytes are below 0x80;
 * the invoke ids made here are kept so too.
 */
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <pthread.h>
#include <unistd.h>
#include <netdb.h>
#include <sys/socket.h>

#define MAXSTREAMS 16
#define DEVLEN 64
#define ACSERR_BADPARAMETER -2
#define ACSERR_NOSERVER -5
#define ACSERR_NOMESSAGE -8
#define ACSERR_BADHDL -10
#define ACSERR_STREAM_FAILED -11

struct stream { int fd; char in[65536]; int inlen; };
static struct stream streams[MAXSTREAMS + 1];
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static int counter;

/* An invoke id whose bytes are all below 0x80. */
static int next_invoke(void)
{
    int n = ++counter;
    return (n & 0x7F) | ((n >> 7) & 0x7F) << 8 | ((n >> 14) & 0x7F) << 16;
}

static int connect_server(void)
{
    char host[256] = "127.0.0.1", *port = "2555", *colon;
    const char *setting = getenv("CSTA32_SERVER");
    struct addrinfo hints = {0}, *res, *r;
    int fd = -1;
    if (setting && *setting) {
        snprintf(host, sizeof host, "%s", setting);
        if ((colon = strrchr(host, ':')) != NULL) { *colon = 0; port = colon + 1; }
    }
    hints.ai_socktype = SOCK_STREAM;
    if (getaddrinfo(host, port, &hints, &res) != 0) return -1;
    for (r = res; r; r = r->ai_next) {
        fd = socket(r->ai_family, r->ai_socktype, r->ai_protocol);
        if (fd >= 0 && connect(fd, r->ai_addr, r->ai_addrlen) == 0) break;
        if (fd >= 0) close(fd);
        fd = -1;
    }
    freeaddrinfo(res);
    return fd;
}

/* Sends "<invoke>|<service>|<args>" on the stream; returns the invoke id, or a negative ACS error. */
static int request(int h, const char *service, const char *fmt, ...)
{
    char line[2048];
    int n, id;
    va_list ap;
    if (h < 1 || h > MAXSTREAMS) return ACSERR_BADHDL;
    pthread_mutex_lock(&lock);
    if (streams[h].fd <= 0) { pthread_mutex_unlock(&lock); return ACSERR_BADHDL; }
    id = next_invoke();
    n = snprintf(line, sizeof line, "%d|%s", id, service);
    va_start(ap, fmt);
    n += vsnprintf(line + n, sizeof line - n - 1, fmt, ap);
    va_end(ap);
    if (n > (int)sizeof line - 2) n = sizeof line - 2;
    line[n++] = '\n';
    if (send(streams[h].fd, line, n, MSG_NOSIGNAL) != n) id = ACSERR_STREAM_FAILED;
    pthread_mutex_unlock(&lock);
    return id;
}

/* A connection argument: the call id and device that the program packs into its connection buffer. */
static const char *conn(const unsigned char *p, char *out)
{
    int callid = 0;
    char dev[DEVLEN + 1] = "";
    if (p) {
        memcpy(&callid, p, 4);
        memcpy(dev, p + 4, DEVLEN);
        dev[DEVLEN] = 0;
    }
    snprintf(out, DEVLEN + 16, "%d:%s", callid, dev);
    return out;
}

static const char *str(const char *s) { return s ? s : ""; }

static void put_int(char *buf, int pos, int v) { memcpy(buf + pos, &v, 4); }
static void put_short(char *buf, int pos, int v) { short s = (short)v; memcpy(buf + pos, &s, 2); }

/* Lays one event line out as a CSTA event: acsHandle, eventClass, eventType, id, then the items. */
static void layout(int h, char *line, char *buf, int cap)
{
    char *item, *save = NULL, *colon;
    int pos = 12, field = 0;
    put_int(buf, 0, h);
    for (item = strtok_r(line, "|", &save); item; item = strtok_r(NULL, "|", &save), field++) {
        if (field == 0) { put_short(buf, 4, atoi(item)); continue; }
        if (field == 1) { put_short(buf, 6, atoi(item)); continue; }
        if (field == 2) { put_int(buf, 8, atoi(item)); continue; }
        if (pos + 72 > cap) break;
        switch (item[0]) {
        case 'c': /* ConnectionID_t: callID, deviceID[64], devIDType */
            put_int(buf, pos, atoi(item + 1));
            colon = strchr(item, ':');
            if (colon) strncpy(buf + pos + 4, colon + 1, DEVLEN - 1);
            pos += 72;
            break;
        case 'd': /* ExtendedDeviceID_t: deviceID[64], deviceIDType, deviceIDStatus */
            strncpy(buf + pos, item + 1, DEVLEN - 1);
            pos += 72;
            break;
        case 'i':
            put_int(buf, pos, atoi(item + 1));
            pos += 4;
            break;
        }
    }
}

int acsOpenStream(int *handle, int invokeIDType, int invokeID, int streamType, const char *serverID,
                  const char *loginID, const char *passwd, const char *appName, int level, const char *version,
                  short sendQSize, short sendExtraBufs, short recvQSize, short recvExtraBufs, int privateData)
{
    int h, fd;
    if (!handle) return ACSERR_BADPARAMETER;
    fd = connect_server();
    if (fd < 0) return ACSERR_NOSERVER;
    pthread_mutex_lock(&lock);
    for (h = 1; h <= MAXSTREAMS && streams[h].fd > 0; h++) ;
    if (h > MAXSTREAMS) { pthread_mutex_unlock(&lock); close(fd); return ACSERR_NOSERVER; }
    streams[h].fd = fd;
    streams[h].inlen = 0;
    pthread_mutex_unlock(&lock);
    *handle = h;
    return request(h, "OpenStream", "|%s|%s", str(serverID), str(appName));
}

int acsAbortStream(int h, int privateData)
{
    if (h < 1 || h > MAXSTREAMS) return ACSERR_BADHDL;
    pthread_mutex_lock(&lock);
    if (streams[h].fd > 0) close(streams[h].fd);
    streams[h].fd = 0;
    streams[h].inlen = 0;
    pthread_mutex_unlock(&lock);
    return 0;
}

/* Hands the next event to the program: ACSERR_NOMESSAGE while none has come. */
int acsGetEventPoll(int h, char *eventBuf, unsigned short *bufSize, char *privateData, unsigned short *numEvents)
{
    struct stream *s;
    char line[4096], *nl;
    int n, len, cap, pending = 0, i;
    if (numEvents) *numEvents = 0;
    if (h < 1 || h > MAXSTREAMS || !eventBuf || !bufSize) return ACSERR_BADPARAMETER;
    pthread_mutex_lock(&lock);
    s = &streams[h];
    if (s->fd <= 0) { pthread_mutex_unlock(&lock); return ACSERR_BADHDL; }
    if (s->inlen < (int)sizeof s->in) {
        n = recv(s->fd, s->in + s->inlen, sizeof s->in - s->inlen, MSG_DONTWAIT);
        if (n > 0) s->inlen += n;
        if (n == 0) { pthread_mutex_unlock(&lock); return ACSERR_STREAM_FAILED; }
    }
    nl = memchr(s->in, '\n', s->inlen);
    if (!nl) { pthread_mutex_unlock(&lock); return ACSERR_NOMESSAGE; }
    len = nl - s->in;
    if (len >= (int)sizeof line) len = sizeof line - 1;
    memcpy(line, s->in, len);
    line[len] = 0;
    s->inlen -= (nl - s->in) + 1;
    memmove(s->in, nl + 1, s->inlen);
    for (i = 0; i < s->inlen; i++) if (s->in[i] == '\n') pending++;
    pthread_mutex_unlock(&lock);
    cap = *bufSize > 1 ? *bufSize - 1 : 0;
    memset(eventBuf, 0, cap);
    layout(h, line, eventBuf, cap);
    if (numEvents) *numEvents = pending;
    return 0;
}

int cstaMonitorDevice(int h, int invokeID, const char *device, const char *filter, const char *privateData)
{ return request(h, "MonitorDevice", "|%s", str(device)); }

int cstaSnapshotDeviceReq(int h, int invokeID, const char *device, const char *privateData)
{ return request(h, "SnapshotDevice", "|%s", str(device)); }

int cstaMakeCall(int h, int invokeID, const char *calling, const char *called, const char *privateData)
{ return request(h, "MakeCall", "|%s|%s", str(calling), str(called)); }

int cstaAnswerCall(int h, int invokeID, const unsigned char *callID, const char *privateData)
{ char c[DEVLEN + 16]; return request(h, "AnswerCall", "|%s", conn(callID, c)); }

int cstaClearConnection(int h, int invokeID, const unsigned char *callID, const char *privateData)
{ char c[DEVLEN + 16]; return request(h, "ClearConnection", "|%s", conn(callID, c)); }

int cstaHoldCall(int h, int invokeID, const unsigned char *callID, short reservation, const char *privateData)
{ char c[DEVLEN + 16]; return request(h, "HoldCall", "|%s", conn(callID, c)); }

int cstaRetrieveCall(int h, int invokeID, const unsigned char *callID, const char *privateData)
{ char c[DEVLEN + 16]; return request(h, "RetrieveCall", "|%s", conn(callID, c)); }

int cstaConsultationCall(int h, int invokeID, const unsigned char *callID, const char *called, const char *privateData)
{ char c[DEVLEN + 16]; return request(h, "ConsultationCall", "|%s|%s", conn(callID, c), str(called)); }

int cstaTransferCall(int h, int invokeID, const unsigned char *heldCall, const unsigned char *activeCall, const char *privateData)
{ char c1[DEVLEN + 16], c2[DEVLEN + 16]; return request(h, "TransferCall", "|%s|%s", conn(heldCall, c1), conn(activeCall, c2)); }

int cstaConferenceCall(int h, int invokeID, const unsigned char *heldCall, const unsigned char *activeCall, const char *privateData)
{ char c1[DEVLEN + 16], c2[DEVLEN + 16]; return request(h, "ConferenceCall", "|%s|%s", conn(heldCall, c1), conn(activeCall, c2)); }

int cstaAlternateCall(int h, int invokeID, const unsigned char *activeCall, const unsigned char *otherCall, const char *privateData)
{ char c1[DEVLEN + 16], c2[DEVLEN + 16]; return request(h, "AlternateCall", "|%s|%s", conn(activeCall, c1), conn(otherCall, c2)); }

int cstaReconnectCall(int h, int invokeID, const unsigned char *activeCall, const unsigned char *heldCall, const char *privateData)
{ char c1[DEVLEN + 16], c2[DEVLEN + 16]; return request(h, "ReconnectCall", "|%s|%s", conn(activeCall, c1), conn(heldCall, c2)); }

int cstaCallCompletion(int h, int invokeID, short feature, const unsigned char *callID, const char *privateData)
{ char c[DEVLEN + 16]; return request(h, "CallCompletion", "|%d|%s", feature, conn(callID, c)); }

int cstaDeflectCall(int h, int invokeID, const unsigned char *callID, const char *target, const char *privateData)
{ char c[DEVLEN + 16]; return request(h, "DeflectCall", "|%s|%s", conn(callID, c), str(target)); }

int cstaPickupCall(int h, int invokeID, const unsigned char *callID, const char *device, const char *privateData)
{ char c[DEVLEN + 16]; return request(h, "PickupCall", "|%s|%s", conn(callID, c), str(device)); }

int cstaQueryForwarding(int h, int invokeID, const char *device, int privateData)
{ return request(h, "QueryForwarding", "|%s", str(device)); }

int cstaSetForwarding(int h, int invokeID, const char *device, int type, unsigned char on, const char *destination, const char *privateData)
{ return request(h, "SetForwarding", "|%s|%d|%d|%s", str(device), type, on, str(destination)); }

int cstaQueryAgentState(int h, int invokeID, const char *device, const char *privateData)
{ return request(h, "QueryAgentState", "|%s", str(device)); }

int cstaSetAgentState(int h, int invokeID, const char *device, short mode, const char *agentID, const char *group, const char *password, const char *privateData)
{ return request(h, "SetAgentState", "|%s|%d|%s|%s", str(device), mode, str(agentID), str(group)); }

/* Private (PBX-specific) services: the telephone system grants none. */
int cstaEscapeService(int h, int invokeID, const char *privateData)
{ return request(h, "EscapeService", ""); }
