/* Stand-in for usbaccess.dll, the native library of the USB sensors and switches: it reaches no
   device. The devices come from the text file named by USBACCESS_DEVICES, read afresh at each open,
   one line a device: type serial version [temperature [humidity [inputs]]], "-" for a reading it
   lacks. A humidity device reads only once started; switched channels last while the object lives. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define MAX 255
#define FAILED -200.0

static struct { int type, serial, version, inputs, started; double temp, hum; } dev[MAX];
static int count, channels[MAX];

static double reading(const char *s) { char *end; double v = strtod(s, &end); return end == s ? FAILED : v; }
static int ok(short d) { return d >= 0 && d < count; }
static int answers(short d) { return ok(d) && (dev[d].type != 32 || dev[d].started); }
static int outputs(short d) { return dev[d].type == 8 ? 1 : dev[d].type == 40 ? 15 : 0; }
static int mask(short d) { return dev[d].type == 48 ? 15 : outputs(d); }
static int state(short d) { return dev[d].type == 48 ? dev[d].inputs : channels[d]; }

int FCWInitObject(void) { memset(channels, 0, sizeof channels); count = 0; return 1; }
int FCWUnInitObject(int obj) { count = 0; return 1; }
int FCWCloseCleware(int obj) { count = 0; return 1; }

int FCWOpenCleware(int obj) {
    char line[256], temp[32], hum[32], inputs[32];
    const char *path = getenv("USBACCESS_DEVICES");
    FILE *f = path ? fopen(path, "r") : NULL;
    count = 0;
    while (f && count < MAX && fgets(line, sizeof line, f)) {
        strcpy(temp, "-"); strcpy(hum, "-"); strcpy(inputs, "0");
        if (sscanf(line, "%d %d %d %31s %31s %31s", &dev[count].type, &dev[count].serial,
                   &dev[count].version, temp, hum, inputs) < 3) continue;
        dev[count].temp = reading(temp);
        dev[count].hum = reading(hum);
        dev[count].inputs = atoi(inputs);
        dev[count++].started = 0;
    }
    if (f) fclose(f);
    return count;
}

int FCWGetUSBType(int obj, short d) { return ok(d) ? dev[d].type : -1; }
int FCWGetSerialNumber(int obj, short d) { return ok(d) ? dev[d].serial : -1; }
int FCWGetVersion(int obj, short d) { return ok(d) ? dev[d].version : -1; }
int FCWStartDevice(int obj, short d) { return ok(d) ? (dev[d].started = 1) : 0; }
int FCWResetDevice(int obj, short d) { return ok(d); }
int FCWRecover(int obj, short d) { return ok(d); }

double FCWDGetTemperature(int obj, short d) {
    return answers(d) ? dev[d].temp : FAILED;
}
double FCWDGetHumidity(int obj, short d) {
    return answers(d) ? dev[d].hum : FAILED;
}

short FCWSetSwitch(int obj, short d, short id, short on) {
    int bit = 1 << (id - 16);
    if (!ok(d) || id < 16 || id > 19 || !(outputs(d) & bit)) return 0;
    channels[d] = on ? channels[d] | bit : channels[d] & ~bit;
    return 1;
}
short FCWGetSwitch(int obj, short d, int id) {
    if (!ok(d) || id < 16 || id > 19 || !(mask(d) & 1 << (id - 16))) return -1;
    return (state(d) >> (id - 16)) & 1;
}
short FCWGetMultiSwitch(int obj, short d, int *m, int *value, int seq) {
    if (!ok(d)) return -1;
    *m = mask(d);
    *value = state(d) & *m;
    return 1;
}
