/* Stand-in for the handheld's native device library behind 001's DeviceWrapApi (keyboard,
 * device info, battery, display, radios, Bluetooth, accelerometer). No device is rebuilt: what is
 * set can be read back, and what a device reports comes from environment variables:
 *   VELRARA_SERIAL ("-": the serial cannot be read), VELRARA_MODEL (model id), VELRARA_MODEL_NAME, VELRARA_FIRMWARE,
 *   VELRARA_BATTERY (percent), VELRARA_EXTPOWER (0/1), VELRARA_BT_DEVICES ("name@AABBCCDDEEFF;..."),
 *   VELRARA_LOG (a file that beeps, LEDs and resets are written to).
 * Strings are UTF-16, as the managed declarations marshal them (CharSet.Unicode). */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <pthread.h>
#include <unistd.h>
#include <time.h>

typedef uint16_t wchar16;
#define EXPORT __attribute__((visibility("default")))

static const char *env(const char *name, const char *fallback) { const char *v = getenv(name); return v && *v ? v : fallback; }

static void to16(wchar16 *dst, int size, const char *src)
{
    int i = 0;
    for (; src && src[i] && i < size - 1; i++) dst[i] = (unsigned char)src[i];
    if (size > 0) dst[i] = 0;
}

static void from16(char *dst, int size, const wchar16 *src)
{
    int i = 0;
    for (; src && src[i] && i < size - 1; i++) dst[i] = (char)src[i];
    dst[i] = 0;
}

static void logline(const char *what, long a, long b)
{
    const char *path = getenv("VELRARA_LOG");
    if (!path) return;
    FILE *f = fopen(path, "a");
    if (!f) return;
    fprintf(f, "%s %ld %ld\n", what, a, b);
    fclose(f);
}

/* Keyboard */
static int multitap = 1;
static uint32_t keyInputState;
static char keymapId[17] = "DEFAULT";
static uint16_t customKeys[256][2];
static int customCount, customEnabled;

EXPORT int Unmanaged_KeybdGetType(void) { return atoi(env("VELRARA_KEYBOARD", "2")); }
EXPORT int Unmanaged_KeybdGetMultitapDelay(void) { return multitap; }
EXPORT int Unmanaged_KeybdSetMultitapDelay(int delay) { if (delay < 0 || delay > 4) return 0; multitap = delay; return 1; }
EXPORT int Unmanaged_KeybdLoadKeymap(const wchar16 *path)
{
    char p[512];
    from16(p, sizeof p, path);
    FILE *f = fopen(p, "rb");
    if (!f) return -10;
    fclose(f);
    const char *name = strrchr(p, '/');
    name = name ? name + 1 : p;
    snprintf(keymapId, sizeof keymapId, "%.16s", name);
    return 0;
}
EXPORT int Unmanaged_KeybdGetKeymapID(wchar16 *id, int size) { to16(id, size, keymapId); return 1; }
EXPORT uint32_t Unmanaged_KeybdGetKeyInputState(void) { return keyInputState; }
EXPORT int Unmanaged_KeybdSetKeyInputState(uint32_t state) { keyInputState = state; return 1; }
EXPORT int Unmanaged_KeybdCustomClearList(void) { customCount = 0; return 1; }
EXPORT int Unmanaged_KeybdCustomSetList(const uint16_t *list, uint32_t count)
{
    if (count > 256) return 0;
    for (uint32_t i = 0; i < count; i++) { customKeys[i][0] = list[2 * i]; customKeys[i][1] = list[2 * i + 1]; }
    customCount = (int)count;
    return 1;
}
EXPORT int Unmanaged_KeybdCustomGetListLength(void) { return customCount; }
EXPORT int Unmanaged_KeybdCustomGetList(uint16_t *list, uint32_t count)
{
    int n = (int)count < customCount ? (int)count : customCount;
    for (int i = 0; i < n; i++) { list[2 * i] = customKeys[i][0]; list[2 * i + 1] = customKeys[i][1]; }
    return n;
}
EXPORT int Unmanaged_KeybdCustomSetEntry(uint16_t key, uint16_t output)
{
    for (int i = 0; i < customCount; i++) if (customKeys[i][0] == key) { customKeys[i][1] = output; return 1; }
    if (customCount >= 256) return 0;
    customKeys[customCount][0] = key;
    customKeys[customCount++][1] = output;
    return 1;
}
EXPORT int Unmanaged_KeybdCustomGetEntry(uint16_t key, uint16_t *output)
{
    for (int i = 0; i < customCount; i++) if (customKeys[i][0] == key) { *output = customKeys[i][1]; return 1; }
    return 0;
}
EXPORT int Unmanaged_KeybdCustomSetEnableState(int enable) { customEnabled = enable != 0; return 1; }
EXPORT int Unmanaged_KeybdCustomGetEnableState(void) { return customEnabled; }

/* Device information and power */
static int bootType = 0, touch = 1, batterySuspend = 60000, acSuspend = 300000, brightness = 15, backlight = 1;
static uint16_t thresholds[2] = { 20, 5 };
static int triggers[8];

EXPORT int Unmanaged_DeviceGetBootType(void) { return bootType; }
EXPORT int Unmanaged_DeviceGetVersionCount(void) { return 2; }
EXPORT int Unmanaged_DeviceGetVersionInfo(uint32_t index, wchar16 *label, int labelLen, wchar16 *version, int versionLen)
{
    if (index == 0) { to16(label, labelLen, "Firmware"); to16(version, versionLen, env("VELRARA_FIRMWARE", "1.00")); return 1; }
    if (index == 1) { to16(label, labelLen, "Device API"); to16(version, versionLen, "1.0"); return 1; }
    return 0;
}
EXPORT int Unmanaged_DeviceGetFlashFileRoot(wchar16 *root, int size) { to16(root, size, env("VELRARA_FLASH_ROOT", "\\Flash Disk")); return 1; }
EXPORT int Unmanaged_DeviceSetTouchScreenEnable(int enable) { touch = enable != 0; return 1; }
EXPORT int Unmanaged_DeviceGetTouchScreenEnable(int32_t *enabled) { *enabled = touch; return 1; }
EXPORT int Unmanaged_DeviceGetModel(void) { return atoi(env("VELRARA_MODEL", "7")); }
EXPORT int Unmanaged_DeviceGetModelName(wchar16 *name, int size) { to16(name, size, env("VELRARA_MODEL_NAME", "Falcon X3")); return 0; }
EXPORT int Unmanaged_DeviceGetSerialNumber(wchar16 *sn, int size)
{
    const char *serial = getenv("VELRARA_SERIAL");
    if (serial && strcmp(serial, "-") == 0) return 0;
    to16(sn, size, serial ? serial : "STANDIN0001");
    return 1;
}
EXPORT int Unmanaged_DeviceGetBatteryInfo(uint8_t *record)
{
    memset(record, 0, 72);
    uint32_t capacity = 2200; uint16_t year = 2024, week = 12;
    memcpy(record, &capacity, 4); memcpy(record + 4, &year, 2); memcpy(record + 6, &week, 2);
    to16((wchar16 *)(record + 8), 16, "BAT-STANDIN");
    to16((wchar16 *)(record + 40), 16, "Stand-in");
    return 1;
}
EXPORT int Unmanaged_DeviceGetBatteryLevel(void) { return atoi(env("VELRARA_BATTERY", "100")); }
EXPORT int Unmanaged_DeviceGetExtPowerStatus(void) { return atoi(env("VELRARA_EXTPOWER", "1")) != 0; }
EXPORT int Unmanaged_DeviceGetBatterySuspendTimeout(void) { return batterySuspend; }
EXPORT int Unmanaged_DeviceSetBatterySuspendTimeout(uint32_t ms) { batterySuspend = (int)ms; return 1; }
EXPORT int Unmanaged_DeviceGetACSuspendTimeout(void) { return acSuspend; }
EXPORT int Unmanaged_DeviceSetACSuspendTimeout(uint32_t ms) { acSuspend = (int)ms; return 1; }
static int modem, phone, gps, wifi = 1, bt, btInitialized;
EXPORT int Unmanaged_DeviceEnableModem(int enable) { modem = enable != 0; return 1; }
EXPORT int Unmanaged_DevicePlayBeep(int tone, int time, int async) { logline("beep", tone, time); return 1; }
EXPORT int Unmanaged_DeviceEnableLED(int led, int enable) { logline("led", led, enable); return 1; }
EXPORT int Unmanaged_DeviceBlinkLED(int led, int count, uint32_t on, uint32_t off) { logline("blink", led, count); return 1; }
EXPORT int Unmanaged_DeviceSetBatteryThreshold(const uint16_t *two) { if (two[1] > two[0]) return 0; thresholds[0] = two[0]; thresholds[1] = two[1]; return 1; }
EXPORT int Unmanaged_DeviceGetBatteryThreshold(uint16_t *two) { two[0] = thresholds[0]; two[1] = thresholds[1]; return 1; }
EXPORT int Unmanaged_DeviceGetHardwareInfo(int32_t *hardware) { *hardware = atoi(env("VELRARA_HARDWARE", "0")); return 1; }
EXPORT int Unmanaged_DeviceGetMetric(int id) { return id == 0 ? 42 : -1; }
EXPORT int Unmanaged_DeviceGetTriggerType(int trigger) { return trigger >= 0 && trigger < 8 ? triggers[trigger] : -1; }
EXPORT int Unmanaged_DeviceSetTriggerType(int trigger, int type) { if (trigger < 0 || trigger >= 8) return 0; triggers[trigger] = type; return 1; }
EXPORT int Unmanaged_DisplayGetBkltBrightness(void) { return brightness; }
EXPORT int Unmanaged_DisplaySetBkltBrightness(int level) { brightness = level; return brightness; }
EXPORT int Unmanaged_DisplayGetBkltState(void) { return backlight; }
EXPORT int Unmanaged_DisplayBkltEnable(int enable) { backlight = enable; return backlight; }
EXPORT int Unmanaged_DeviceGetOSType(void) { return 0; }
EXPORT int Unmanaged_DeviceGetLanguage(void) { return 1; }
EXPORT int Unmanaged_DeviceReset(int type) { if (type < 0 || type > 2) return 0; bootType = type; logline("reset", type, 0); return 1; }
EXPORT int Unmanaged_DeviceGetIsInCradle(void) { return atoi(env("VELRARA_EXTPOWER", "1")) != 0; }

/* Radios */
EXPORT int Unmanaged_PhoneSetPowerState(int on) { phone = on != 0; return 1; }
EXPORT int Unmanaged_PhoneGetPowerStatus(void) { return phone; }
EXPORT int Unmanaged_GPSSetPowerState(int on) { gps = on != 0; return 1; }
EXPORT int Unmanaged_GPSGetPowerStatus(void) { return gps; }
EXPORT int Unmanaged_WiFiSetPowerState(int on) { wifi = on != 0; return 1; }
EXPORT int Unmanaged_WiFiGetPowerStatus(void) { return wifi; }
EXPORT int Unmanaged_WiFiGetMacAddress(uint8_t *mac) { if (!wifi) return 0; uint8_t m[6] = { 0x00, 0x17, 0x23, 0x00, 0x00, 0x01 }; memcpy(mac, m, 6); return 1; }
EXPORT int Unmanaged_WiFiGetRssi(int32_t *rssi) { if (!wifi) return 0; *rssi = -55; return 1; }
EXPORT int Unmanaged_WiFiGetSignalQuality(int32_t *quality) { if (!wifi) return 0; *quality = 80; return 1; }

/* Bluetooth: devices to discover come from VELRARA_BT_DEVICES; pairings are kept here. */
#define BT_RECORD 552
#define PAIR_RECORD 584
typedef struct { char name[64]; char addr[13]; int port; } pairing;
static pairing pairings[15];
static int pairingCount;

EXPORT int Unmanaged_BtInitialize(void) { btInitialized = 1; return 1; }
EXPORT int Unmanaged_BtTerminate(void) { btInitialized = 0; return 1; }
EXPORT int Unmanaged_BtStatus(int *status) { *status = bt; return 1; }
EXPORT int Unmanaged_BtEnable(int on) { bt = on != 0; return 1; }
EXPORT int Unmanaged_BtGetPairingCount(void) { return pairingCount; }

static int discover(char names[15][64], char addrs[15][13])
{
    char list[2048];
    snprintf(list, sizeof list, "%s", env("VELRARA_BT_DEVICES", ""));
    int n = 0;
    for (char *item = strtok(list, ";"); item && n < 15; item = strtok(NULL, ";"))
    {
        char *at = strchr(item, '@');
        if (!at || strlen(at + 1) != 12) continue;
        *at = 0;
        snprintf(names[n], 64, "%s", item);
        snprintf(addrs[n], 13, "%s", at + 1);
        n++;
    }
    return n;
}

static void writeDevice(uint8_t *rec, const char *name, const char *addr)
{
    to16((wchar16 *)rec, 256, name);
    uint64_t a = strtoull(addr, NULL, 16);
    memcpy(rec + 512, &a, 8);
    to16((wchar16 *)(rec + 520), 14, addr);
    uint32_t cod = 0x1F00;
    memcpy(rec + 548, &cod, 4);
}

EXPORT int Unmanaged_BtDiscoverSerialDevices(uint8_t *buffer)
{
    if (!bt || !btInitialized) return 0;
    char names[15][64], addrs[15][13];
    uint32_t n = (uint32_t)discover(names, addrs);
    memset(buffer, 0, 8 + BT_RECORD * 15);
    memcpy(buffer, &n, 4);
    for (uint32_t i = 0; i < n; i++) writeDevice(buffer + 8 + i * BT_RECORD, names[i], addrs[i]);
    return 1;
}

EXPORT int Unmanaged_BtCreateSerialPairing(const wchar16 *addrStr, int portIndex)
{
    char addr[13], names[15][64], addrs[15][13];
    from16(addr, sizeof addr, addrStr);
    int n = discover(names, addrs);
    for (int i = 0; i < n; i++)
    {
        if (strcasecmp(addrs[i], addr) != 0) continue;
        for (int j = 0; j < pairingCount; j++) if (strcasecmp(pairings[j].addr, addr) == 0) { pairings[j].port = portIndex; return 1; }
        if (pairingCount >= 15) return 0;
        snprintf(pairings[pairingCount].name, 64, "%s", names[i]);
        snprintf(pairings[pairingCount].addr, 13, "%s", addrs[i]);
        pairings[pairingCount++].port = portIndex;
        return 1;
    }
    return 0;
}

EXPORT int Unmanaged_BtClearSerialPairing(const wchar16 *addrStr)
{
    char addr[13];
    from16(addr, sizeof addr, addrStr);
    for (int j = 0; j < pairingCount; j++)
        if (strcasecmp(pairings[j].addr, addr) == 0) { pairings[j] = pairings[--pairingCount]; return 1; }
    return 0;
}

EXPORT int Unmanaged_BtClearAllPairings(void) { pairingCount = 0; return 1; }

/* Pairing records: a device record (552 bytes) then auth, encrypt (int32), port (8 UTF-16
 * chars), port index and direction (int32): 584 bytes; an 8-byte header holds the count. */
EXPORT int Unmanaged_BtGetPairingInfo(uint8_t *buffer, int count)
{
    memset(buffer, 0, 8 + PAIR_RECORD * 15);
    uint32_t n = (uint32_t)(count < pairingCount ? count : pairingCount);
    memcpy(buffer, &n, 4);
    for (uint32_t i = 0; i < n; i++)
    {
        uint8_t *rec = buffer + 8 + i * PAIR_RECORD;
        writeDevice(rec, pairings[i].name, pairings[i].addr);
        int32_t one = 1, outgoing = 1, index = pairings[i].port;
        char port[8];
        snprintf(port, sizeof port, "COM%d:", pairings[i].port);
        memcpy(rec + 552, &one, 4);
        memcpy(rec + 556, &one, 4);
        to16((wchar16 *)(rec + 560), 8, port);
        memcpy(rec + 576, &index, 4);
        memcpy(rec + 580, &outgoing, 4);
    }
    return 1;
}

/* Accelerometer: while started, a thread posts the message to the window through the poster
 * that the managed side registers (there is no window system message queue to post to here). */
typedef struct { uint32_t timeStampMs; float x, y, z; } accdata;
typedef void (*poster)(void *hwnd, int msg);
static poster post;
static void *accWindow;
static int accMsg, accRunning;
static uint32_t accInterval;
static pthread_t accThread;
static uint32_t samples;

static uint32_t now_ms(void) { struct timespec t; clock_gettime(CLOCK_MONOTONIC, &t); return (uint32_t)(t.tv_sec * 1000 + t.tv_nsec / 1000000); }

EXPORT void DeviceStandIn_SetPoster(poster p) { post = p; }

static void *sampler(void *arg)
{
    (void)arg;
    while (accRunning)
    {
        usleep((accInterval ? accInterval : 100) * 1000);
        if (accRunning && post) post(accWindow, accMsg);
    }
    return NULL;
}

EXPORT void *Unmanaged_AccelerometerOpen(const wchar16 *deviceName)
{
    char name[16];
    from16(name, sizeof name, deviceName);
    return strcmp(name, "DGS1:") == 0 ? (void *)&accWindow : NULL;
}

EXPORT int Unmanaged_AccelerometerStartMsg(void *h, uint32_t interval, void *hwnd, int msg)
{
    if (!h) return 0;
    if (accRunning) { accRunning = 0; pthread_join(accThread, NULL); }
    accWindow = hwnd; accMsg = msg; accInterval = interval; accRunning = 1;
    return pthread_create(&accThread, NULL, sampler, NULL) == 0;
}

EXPORT int Unmanaged_AccelerometerStop(void *h)
{
    if (!h) return 0;
    if (accRunning) { accRunning = 0; pthread_join(accThread, NULL); }
    return 1;
}

EXPORT int Unmanaged_AccelerometerClose(void *h) { return h != NULL; }

EXPORT int Unmanaged_AccelerometerRead(void *h, accdata *d)
{
    if (!h) return 0;
    samples++;
    d->timeStampMs = now_ms();
    d->x = 0.0f; d->y = (float)(samples % 10) / 10.0f; d->z = 9.81f;
    return 1;
}
