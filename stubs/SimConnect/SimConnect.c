/* Stand-in for the native SimConnect library (SimConnect.dll / libSimConnect.so), called members
 * only, as Module1 of SimConnect_UDP and MFS2020_GamePlugin calls them. The "sim" is the text
 * file named by SIMCONNECT_STUB_DATA, one "DATUM NAME=value" per line (e.g. "PLANE PITCH
 * DEGREES=2.5"), read again for every data request; a datum missing from it is 0. Without a
 * readable file the sim is not running and Open fails. Data are sent as FLOAT64, the only type
 * the callers ask for. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define S_OK 0
#define E_FAIL 0x80004005u
#define MAX_CONN 16
#define MAX_DATUM 64
#define MAX_QUEUE 64

typedef struct { int define_id; char name[64]; } Datum;
typedef struct {
    int open;
    Datum datums[MAX_DATUM];
    int ndatums;
    int queue[MAX_QUEUE][2]; /* request id, define id */
    int head, count;
    unsigned char msg[40 + 8 * MAX_DATUM];
} Conn;

static Conn conns[MAX_CONN]; /* a handle is pointer-sized, as the real HANDLE: &conns[i] */

static Conn *conn(void *h) { Conn *c = h; return c >= conns && c < conns + MAX_CONN && c->open ? c : NULL; }

static double datum_value(FILE *f, const char *name)
{
    char line[256];
    size_t n = strlen(name);
    rewind(f);
    while (fgets(line, sizeof line, f))
        if (strncmp(line, name, n) == 0 && line[n] == '=')
            return atof(line + n + 1);
    return 0;
}

unsigned SimConnect_Open(void **phSimConnect, const char *name, unsigned hWnd, unsigned userEventWin32, unsigned hEventHandle, int configIndex)
{
    const char *path = getenv("SIMCONNECT_STUB_DATA");
    FILE *f = path ? fopen(path, "r") : NULL;
    if (!f) return E_FAIL;
    fclose(f);
    for (int i = 0; i < MAX_CONN; i++)
        if (!conns[i].open) {
            memset(&conns[i], 0, sizeof conns[i]);
            conns[i].open = 1;
            *phSimConnect = &conns[i];
            return S_OK;
        }
    return E_FAIL;
}

unsigned SimConnect_Close(void *h)
{
    Conn *c = conn(h);
    if (!c) return E_FAIL;
    c->open = 0;
    return S_OK;
}

int SimConnect_AddToDataDefinition(void *h, int defineId, const char *datumName, const char *unitsName, int datumType, float epsilon, int datumId)
{
    Conn *c = conn(h);
    if (!c || c->ndatums == MAX_DATUM) return E_FAIL;
    c->datums[c->ndatums].define_id = defineId;
    snprintf(c->datums[c->ndatums].name, sizeof c->datums[0].name, "%s", datumName);
    c->ndatums++;
    return S_OK;
}

unsigned SimConnect_RequestDataOnSimObjectType(void *h, int requestId, unsigned defineId, unsigned radiusMeters, unsigned objectType)
{
    Conn *c = conn(h);
    if (!c || c->count == MAX_QUEUE) return E_FAIL;
    int *q = c->queue[(c->head + c->count++) % MAX_QUEUE];
    q[0] = requestId;
    q[1] = defineId;
    return S_OK;
}

/* One queued reply per call: SIMCONNECT_RECV_SIMOBJECT_DATA_BYTYPE (id 9) with the definition's
 * datums as doubles from byte 40, or SIMCONNECT_RECV_EXCEPTION (id 1) for a definition with no
 * datums. The buffer stays valid until the next call on this handle. */
int SimConnect_GetNextDispatch(void *h, void **ppData, unsigned *pcbData)
{
    Conn *c = conn(h);
    if (!c || c->count == 0) return E_FAIL;
    int *q = c->queue[c->head];
    c->head = (c->head + 1) % MAX_QUEUE;
    c->count--;
    unsigned *w = (unsigned *)c->msg;
    const char *path = getenv("SIMCONNECT_STUB_DATA");
    FILE *f = path ? fopen(path, "r") : NULL;
    int n = 0;
    for (int i = 0; i < c->ndatums && f; i++)
        if (c->datums[i].define_id == q[1]) {
            double v = datum_value(f, c->datums[i].name);
            memcpy(c->msg + 40 + 8 * n++, &v, 8);
        }
    if (f) fclose(f);
    if (n == 0) {
        unsigned e[6] = { 24, 1, 1, 3 /* unrecognized id */, 0, 0 };
        memcpy(w, e, sizeof e);
    } else {
        unsigned d[10] = { 40 + 8 * n, 1, 9, q[0], 0 /* user object */, q[1], 0, 1, 1, n };
        memcpy(w, d, sizeof d);
    }
    *ppData = c->msg;
    *pcbData = w[0];
    return S_OK;
}
