/* Stand-in for the camera library "ICubeSDK" and its USB camera, which these machines lack: a simulated
 * camera, written from the declarations in src/ICubeApi.vb. It draws no window and touches no USB.
 * Build: gcc -shared -fPIC -pthread -o libICubeSDK.so ICubeSDK.c */
#include <pthread.h>
#include <stdio.h>
#include <string.h>

enum { IC_SUCCESS = 0, IC_ERROR = 1, IC_IF_NOT_OPEN = -1, IC_WRONG_PARAM = -2, IC_ALREADY_DONE = -4,
       IC_NOT_IF_STARTED = -7, IC_D3D_INIT = -12 };
enum { DLL_VERSION = 0, API_VERSION = 1, IS_CLOSED = 0, IS_OPEN = 1 };

static pthread_mutex_t mu = PTHREAD_MUTEX_INITIALIZER;
static struct {
    int inited, open;
} c;

/* Every call that takes the lock leaves through here. */
static int done(int r) { pthread_mutex_unlock(&mu); return r; }

static int check(int cam) { return cam != 0 ? IC_WRONG_PARAM : !c.open ? IC_IF_NOT_OPEN : IC_SUCCESS; }

#define ENTER(cam) do { pthread_mutex_lock(&mu); int r_ = check(cam); if (r_) return done(r_); } while (0)

int ICubeSDK_Init(void) { pthread_mutex_lock(&mu); c.inited = 1; return done(IC_SUCCESS); }

void ICubeSDK_GetVersion(int type, char *version)
{
    if (type == DLL_VERSION || type == API_VERSION) strcpy(version, type == DLL_VERSION ? "1.0.0.0" : "1.0");
}

int ICubeSDK_Open(int cam)
{
    pthread_mutex_lock(&mu);
    if (cam != 0) return done(IC_WRONG_PARAM);
    if (!c.inited) return done(IC_D3D_INIT);
    if (c.open) return done(IC_ALREADY_DONE);
    c.open = 1;
    return done(IC_SUCCESS);
}

int ICubeSDK_Close(int cam)
{
    ENTER(cam);
    c.open = 0;
    return done(IC_SUCCESS);
}

int ICubeSDK_IsOpen(int cam) { return cam == 0 && c.open ? IS_OPEN : IS_CLOSED; }
int ICubeSDK_IsOpenEx(int cam) { return ICubeSDK_IsOpen(cam); }

static int text(int cam, char *out, const char *s) { ENTER(cam); strcpy(out, s); return done(IC_SUCCESS); }
int ICubeSDK_GetName(int cam, char *name) { return text(cam, name, "SIM-1280"); }
int ICubeSDK_GetFWVersion(int cam, char *version) { return text(cam, version, "2.1"); }
int ICubeSDK_GetSerialNum(int cam, char *serial) { return text(cam, serial, "SC000417"); }
