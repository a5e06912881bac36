/* Stand-in, not the real thing: the entry points of the Windows DLLs hid.dll, setupapi.dll,
 * kernel32.dll and user32.dll that the program calls, and the Norraren board behind them. One
 * shared library, linked as libhid.so, libsetupapi.so, libkernel32.so and libuser32.so, which Mono
 * loads for those DLL names from LD_LIBRARY_PATH, so that all four share one board.
 * Two HID interfaces are present: another device, then the board. The board keeps Port0 and
 * Port1, the mode and power of its eight LEDs (LED n is Port1 bit n, lit while the bit is low) and
 * its firmware info, takes the output reports that Norraren sends and answers the last request in
 * an input report. Each change it makes to the board is written on stderr. */
#include <stdint.h>
#include <stdio.h>
#include <string.h>
#include <ctype.h>
#include <time.h>

typedef uint32_t DWORD;
typedef int32_t BOOL;
typedef uint8_t BOOLEAN;
typedef uint16_t WCHAR;
typedef void *HANDLE;
typedef struct { uint32_t data1; uint16_t data2, data3; uint8_t data4[8]; } GUID;
typedef struct { DWORD cbSize; GUID classGuid; DWORD flags; uintptr_t reserved; } SP_DEVICE_INTERFACE_DATA;
typedef struct { uint32_t size; uint16_t vendorID, productID, versionNumber; } HIDD_ATTRIBUTES;

#define INVALID_HANDLE_VALUE ((HANDLE)(intptr_t)-1)
#define DIGCF_PRESENT 0x2
#define DIGCF_DEVICEINTERFACE 0x10
#define GENERIC_WRITE 0x40000000u
#define DBT_DEVTYP_DEVICEINTERFACE 5
#define REPORT_LENGTH 65
#define HANDLE_BASE 0x100
#define MAX_HANDLES 16
enum { CMD_GET_INFO = 1, CMD_READ_PORTS, CMD_WRITE_PORT, CMD_LED_CTRL, CMD_LED_PWR };

static const GUID hidGuid = {0x4d1e55b2, 0xf16f, 0x11cf, {0x88, 0xcb, 0x00, 0x11, 0x11, 0x00, 0x00, 0x30}};
static const struct { const char *path; uint16_t vendorID, productID; } devices[] = {
    {"\\\\?\\hid#vid_1234&pid_0001#7&1c2e5a3&0&0000#{4d1e55b2-f16f-11cf-88cb-001111000030}", 0x1234, 0x0001},
    {"\\\\?\\hid#vid_2047&pid_0301#7&2b8d41f&0&0000#{4d1e55b2-f16f-11cf-88cb-001111000030}", 0x2047, 0x0301},
};
#define DEVICE_COUNT (int)(sizeof devices / sizeof *devices)
#define BOARD 1

/* The device info sets: none present for another class, all for the HID class. */
static int deviceInfoSets[2] = {0, DEVICE_COUNT};
static struct { int used, device; DWORD access; } handles[MAX_HANDLES];
static int registration;

/* The board: firmware version, month, day and year since 2000. */
static const uint8_t firmwareInfo[4] = {2, 6, 15, 16};
static uint8_t port[2] = {255, 255}, flashing, power[8] = {100, 100, 100, 100, 100, 100, 100, 100};
static uint8_t lastRequest;

static int equalsIgnoreCase(const WCHAR *name, const char *path)
{
    for (; *path; name++, path++)
        if (*name > 127 || tolower(*name) != tolower((unsigned char)*path)) return 0;
    return *name == 0;
}

static int deviceOf(HANDLE handle)
{
    intptr_t i = (intptr_t)handle - HANDLE_BASE;
    return i >= 0 && i < MAX_HANDLES && handles[i].used ? handles[i].device : -1;
}

/* A flashing LED's bit changes every half second. */
static uint8_t readPort1(void)
{
    struct timespec now;
    clock_gettime(CLOCK_MONOTONIC, &now);
    return (now.tv_nsec / 500000000) % 2 ? port[1] | flashing : port[1] & ~flashing;
}

void HidD_GetHidGuid(GUID *guid) { *guid = hidGuid; }

HANDLE SetupDiGetClassDevsW(const GUID *classGuid, const WCHAR *enumerator, HANDLE parent, DWORD flags)
{
    if ((flags & (DIGCF_PRESENT | DIGCF_DEVICEINTERFACE)) != (DIGCF_PRESENT | DIGCF_DEVICEINTERFACE)) return INVALID_HANDLE_VALUE;
    return &deviceInfoSets[memcmp(classGuid, &hidGuid, sizeof(GUID)) == 0];
}

BOOL SetupDiEnumDeviceInterfaces(HANDLE set, void *deviceInfoData, const GUID *classGuid, DWORD index, SP_DEVICE_INTERFACE_DATA *data)
{
    if (set == INVALID_HANDLE_VALUE || index >= (DWORD)*(int *)set || data->cbSize != sizeof(SP_DEVICE_INTERFACE_DATA)) return 0;
    data->classGuid = *classGuid;
    data->flags = 1;
    data->reserved = index;
    return 1;
}

BOOL SetupDiGetDeviceInterfaceDetailW(HANDLE set, const SP_DEVICE_INTERFACE_DATA *data, void *detail, DWORD size, DWORD *requiredSize, void *deviceInfoData)
{
    const char *path = devices[data->reserved].path;
    DWORD required = 4 + (strlen(path) + 1) * sizeof(WCHAR);
    if (requiredSize) *requiredSize = required;
    if (!detail || size < required || *(DWORD *)detail != (sizeof(void *) == 8 ? 8 : 6)) return 0;
    WCHAR *name = (WCHAR *)((char *)detail + 4);
    do *name++ = (unsigned char)*path; while (*path++);
    return 1;
}

BOOL SetupDiDestroyDeviceInfoList(HANDLE set) { return set != INVALID_HANDLE_VALUE; }

HANDLE CreateFileW(const WCHAR *fileName, DWORD access, DWORD shareMode, void *security, DWORD disposition, DWORD flags, HANDLE templateFile)
{
    for (int device = 0; device < DEVICE_COUNT; device++) {
        if (!equalsIgnoreCase(fileName, devices[device].path)) continue;
        for (int i = 0; i < MAX_HANDLES; i++) {
            if (handles[i].used) continue;
            handles[i].used = 1;
            handles[i].device = device;
            handles[i].access = access;
            return (HANDLE)(intptr_t)(HANDLE_BASE + i);
        }
    }
    return INVALID_HANDLE_VALUE;
}

BOOL CloseHandle(HANDLE handle)
{
    if (deviceOf(handle) < 0) return 0;
    handles[(intptr_t)handle - HANDLE_BASE].used = 0;
    return 1;
}

BOOLEAN HidD_GetAttributes(HANDLE handle, HIDD_ATTRIBUTES *attributes)
{
    int device = deviceOf(handle);
    if (device < 0) return 0;
    attributes->vendorID = devices[device].vendorID;
    attributes->productID = devices[device].productID;
    attributes->versionNumber = 0x0100;
    return 1;
}

static int isBoardReport(HANDLE handle, const uint8_t *report, DWORD length)
{
    return deviceOf(handle) == BOARD && (handles[(intptr_t)handle - HANDLE_BASE].access & GENERIC_WRITE)
        && length == REPORT_LENGTH && report[0] == 0;
}

BOOLEAN HidD_SetOutputReport(HANDLE handle, const uint8_t *report, DWORD length)
{
    if (!isBoardReport(handle, report, length)) return 0;
    uint8_t command = report[1], target = report[2], value = report[3], bit = 1 << (target & 7);
    static const char *modes[] = {"off", "on", "flashing"};
    switch (command) {
    case CMD_GET_INFO:
    case CMD_READ_PORTS:
        break;
    case CMD_WRITE_PORT:
        if (target > 1) return 0;
        port[target] = value;
        if (target == 1) flashing = 0;
        fprintf(stderr, "Port%d = %d\n", target, value);
        break;
    case CMD_LED_CTRL:
        if (target > 7 || value > 2) return 0;
        flashing &= ~bit;
        if (value == 2) flashing |= bit;
        else if (value == 1) port[1] &= ~bit;
        else port[1] |= bit;
        fprintf(stderr, "LED%d %s\n", target, modes[value]);
        break;
    case CMD_LED_PWR:
        if (target > 7 || value > 100) return 0;
        power[target] = value;
        fprintf(stderr, "LED%d power %d%%\n", target, value);
        break;
    default:
        return 0;
    }
    lastRequest = command;
    return 1;
}

BOOLEAN HidD_GetInputReport(HANDLE handle, uint8_t *report, DWORD length)
{
    if (!isBoardReport(handle, report, length)) return 0;
    memset(report + 1, 0, length - 1);
    report[1] = lastRequest;
    if (lastRequest == CMD_GET_INFO) {
        memcpy(report + 2, firmwareInfo, sizeof firmwareInfo);
    } else if (lastRequest == CMD_READ_PORTS) {
        report[2] = port[0];
        report[3] = readPort1();
    } else {
        return 0;
    }
    return 1;
}

HANDLE RegisterDeviceNotificationW(HANDLE recipient, const DWORD *filter, DWORD flags)
{
    return recipient && filter && filter[1] == DBT_DEVTYP_DEVICEINTERFACE ? &registration : NULL;
}

/* For the tests only: the power in percent of LED led. */
int StubLedPower(int led) { return power[led & 7]; }
