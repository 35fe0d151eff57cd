/*
 * Stand-in for the camera vendor's native SDK XCloudSDK.dll, which is not to be had here. Built as
 * libXCloudSDK.so, which Mono loads for "XCloudSDK.dll". It holds only the calls the program makes.
 * The devices it "finds" come from the JSON file named by the environment variable
 * XCLOUDSDK_DEVICES, in the format of a search reply:
 *   [{"SN","Version","Type","HostIP" (hex, low byte first),"TCPPort","HttpPort","MAC",
 *     "DeviceType","Name","Password"}, ...]
 * A device's id is "ip:port" (TCPPort, 34567 when missing). Login succeeds when the password set
 * for that id matches the file's Password. Answers go to the registered callback from another
 * thread: 13001 (search, nParam1 = count), 12001 (login), 12002 (live play). No video is decoded.
 */
#include <pthread.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <json-c/json.h>

typedef int (*MessageCallBack)(int hObject, int nMsgId, int nParam1, int nParam2, int nParam3,
                               const char *szString, void *pObject, long long lParam, int nSeq,
                               void *pUserData, void *pMsg);

#define MAX_DEVS 256
#define ID_LEN 64

struct login { char id[ID_LEN]; char user[ID_LEN]; char pwd[ID_LEN]; int logged_in; };
struct message { int msg; int p1; int seq; char *str; };

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static MessageCallBack callback;
static void *user_data;
static struct login logins[MAX_DEVS];
static int login_count;
static int last_play;

static void *deliver(void *arg)
{
    struct message *m = arg;
    MessageCallBack cb = callback;
    if (cb)
        cb(1, m->msg, m->p1, 0, 0, m->str ? m->str : "", NULL, 0, m->seq, user_data, NULL);
    free(m->str);
    free(m);
    return NULL;
}

/* Answers on a thread of its own, as the SDK does. */
static void post(int msg, int p1, int seq, const char *str)
{
    pthread_t t;
    struct message *m = calloc(1, sizeof *m);
    m->msg = msg;
    m->p1 = p1;
    m->seq = seq;
    m->str = str ? strdup(str) : NULL;
    if (pthread_create(&t, NULL, deliver, m) == 0)
        pthread_detach(t);
}

static json_object *load_devices(void)
{
    const char *path = getenv("XCLOUDSDK_DEVICES");
    json_object *devs = path ? json_object_from_file(path) : NULL;
    if (devs && !json_object_is_type(devs, json_type_array)) {
        json_object_put(devs);
        devs = NULL;
    }
    return devs;
}

static const char *field(json_object *dev, const char *key)
{
    json_object *v;
    return json_object_object_get_ex(dev, key, &v) ? json_object_get_string(v) : "";
}

/* "ip:port" of a device entry; HostIP holds the address with its lowest byte first. */
static void device_id(json_object *dev, char *out, size_t n)
{
    unsigned long ip = strtoul(field(dev, "HostIP"), NULL, 16);
    json_object *port;
    int p = json_object_object_get_ex(dev, "TCPPort", &port) ? json_object_get_int(port) : 0;
    snprintf(out, n, "%lu.%lu.%lu.%lu:%d", ip & 0xff, (ip >> 8) & 0xff, (ip >> 16) & 0xff,
             (ip >> 24) & 0xff, p > 0 ? p : 34567);
}

static struct login *find_login(const char *id)
{
    for (int i = 0; i < login_count; i++)
        if (strcmp(logins[i].id, id) == 0)
            return &logins[i];
    return NULL;
}

int XCloudSDK_Init(const char *sJsonParam) { return 0; }

void XCloudSDK_UnInit(void)
{
    pthread_mutex_lock(&lock);
    login_count = 0;
    pthread_mutex_unlock(&lock);
}

int XCloudSDK_RegisterCallback(MessageCallBack cb, void *pUserData)
{
    callback = cb;
    user_data = pUserData;
    return 1;
}

void XCloudSDK_UnRegister(void) { callback = NULL; }

int XSDK_SetSDKIntAttr(int nAttrKey, int nValue) { return 0; }

int XCloudSDK_Device_SearchDevices(int hUser, int nTimeout, int nSeq)
{
    json_object *devs = load_devices();
    if (!devs) {
        post(13001, -1, nSeq, NULL);
        return -1;
    }
    post(13001, (int)json_object_array_length(devs), nSeq, json_object_to_json_string(devs));
    json_object_put(devs);
    return 0;
}

int XCloudSDK_Device_SetLocalUserNameAndPwd(const char *sDevId, const char *sUser, const char *sPwd)
{
    pthread_mutex_lock(&lock);
    struct login *l = find_login(sDevId);
    if (!l && login_count < MAX_DEVS)
        l = &logins[login_count++];
    if (l) {
        snprintf(l->id, ID_LEN, "%s", sDevId);
        snprintf(l->user, ID_LEN, "%s", sUser ? sUser : "");
        snprintf(l->pwd, ID_LEN, "%s", sPwd ? sPwd : "");
        l->logged_in = 0;
    }
    pthread_mutex_unlock(&lock);
    return l ? 0 : -1;
}

/* 0 on success; -11301 for a wrong password, -11307 for an unknown device. */
int XCloudSDK_Device_DevLogin(int hUser, const char *sDevId, int nSeq)
{
    json_object *devs = load_devices();
    int result = -11307;
    char id[ID_LEN];
    pthread_mutex_lock(&lock);
    struct login *l = find_login(sDevId);
    for (size_t i = 0; devs && i < json_object_array_length(devs); i++) {
        json_object *dev = json_object_array_get_idx(devs, i);
        device_id(dev, id, sizeof id);
        if (strcmp(id, sDevId) == 0)
            result = l && strcmp(l->pwd, field(dev, "Password")) == 0 ? 0 : -11301;
    }
    if (l)
        l->logged_in = result == 0;
    pthread_mutex_unlock(&lock);
    json_object_put(devs);
    post(12001, result, nSeq, sDevId);
    return result;
}

int XCloudSDK_Device_DevLogout(const char *sDevId)
{
    pthread_mutex_lock(&lock);
    struct login *l = find_login(sDevId);
    if (l)
        l->logged_in = 0;
    pthread_mutex_unlock(&lock);
    return 0;
}

/* A play handle (> 0) for a logged-in device; -11400 when the device is not logged in. */
int XCloudSDK_Device_MediaRealPlay(int hUser, const char *sDevId, int nChannel, int nStreamType,
                                   void *hWnd, int nSeq, const char *szParam)
{
    pthread_mutex_lock(&lock);
    struct login *l = find_login(sDevId);
    int handle = l && l->logged_in ? ++last_play : -11400;
    pthread_mutex_unlock(&lock);
    post(12002, handle, nSeq, sDevId);
    return handle;
}

void XCloudSDK_Device_StopMediaPlay(int nPlayHandle) {}
