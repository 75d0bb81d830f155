/*
 * Stands in for DLL_Ba7nUsb, the USB driver DLL of the BA-7N ballot paper dispenser, which
 * clsBa7nIf calls through DllImport("DLL_Ba7nUsb"). Mono loads this as libDLL_Ba7nUsb.so from
 * beside Mirenia.exe. It answers as an idle dispenser: open and close succeed, it is never busy,
 * its status reads idle with no error, and every request is accepted (result byte 0). Each call is
 * appended to a log: the file named by BA7N_LOG, else DLL_Ba7nUsb.log beside this library.
 *
 * Build: gcc -shared -fPIC -O2 -o libDLL_Ba7nUsb.so DLL_Ba7nUsb.c
 *
 * Arguments follow the DllImport declarations: ByRef structures arrive as pointers to their packed
 * native copies, ByVal UInt32 as uint32_t, the Byte() message buffer as a pointer to its 1024 bytes.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdarg.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>

#define CMD_STATUS 0xC1
#define LEN_STATUS 0x40
#define CMD_SERVICEINFO 0xC9

static void put_log(const char *fmt, ...)
{
    char path[4096];
    const char *env = getenv("BA7N_LOG");
    Dl_info info;
    if (env && *env) {
        snprintf(path, sizeof path, "%s", env);
    } else if (dladdr((void *)put_log, &info) && info.dli_fname && strrchr(info.dli_fname, '/')) {
        snprintf(path, sizeof path, "%.*s/DLL_Ba7nUsb.log",
                 (int)(strrchr(info.dli_fname, '/') - info.dli_fname), info.dli_fname);
    } else {
        snprintf(path, sizeof path, "DLL_Ba7nUsb.log");
    }
    FILE *f = fopen(path, "a");
    if (!f) return;
    time_t t = time(NULL);
    char stamp[32];
    strftime(stamp, sizeof stamp, "%Y/%m/%d %H:%M:%S", localtime(&t));
    fprintf(f, "%s ", stamp);
    va_list ap;
    va_start(ap, fmt);
    vfprintf(f, fmt, ap);
    va_end(ap);
    fputc('\n', f);
    fclose(f);
}

int32_t BA7N_Open(void)
{
    put_log("BA7N_Open -> 0");
    return 0;
}

int32_t BA7N_Close(void)
{
    put_log("BA7N_Close -> 0");
    return 0;
}

int32_t BA7N_BusyChk(uint32_t dwTimeout)
{
    put_log("BA7N_BusyChk timeout=%u -> 0", dwTimeout);
    return 0;
}

/* T_STATUS (64 bytes): header, Status1 0 (neither busy bit 0/1 set), Status2 0, ErrCode 0, rest 0. */
int32_t BA7N_ReadStatus(uint8_t *status)
{
    memset(status, 0, LEN_STATUS);
    status[0] = CMD_STATUS;
    status[1] = LEN_STATUS - 2;
    put_log("BA7N_ReadStatus -> 0 (idle)");
    return 0;
}

/* Every request is accepted. A service-information request (header only) is answered with an
   empty T_SERVICEINFO; any other reply is a T_RESPONSE {cmd, 1, result 0}. */
int32_t BA7N_Request(const uint8_t *cmd, uint32_t cmdLen, uint8_t *rsp, uint32_t rspLen)
{
    char hex[3 * 256 + 1] = "";
    for (uint32_t i = 0; i < cmdLen && i < 256; i++)
        sprintf(hex + 3 * i, "%02X ", cmd[i]);
    memset(rsp, 0, rspLen);
    if (rspLen >= 3) {
        rsp[0] = rspLen > 3 ? CMD_SERVICEINFO : cmd[0];
        rsp[1] = (uint8_t)(rspLen - 2);
    }
    put_log("BA7N_Request cmd=%02X cmdLen=%u rspLen=%u data=[%.*s] -> 0",
            cmdLen ? cmd[0] : 0, cmdLen, rspLen, cmdLen ? (int)strlen(hex) - 1 : 0, hex);
    return 0;
}

void BA7N_DllErrMsg(uint32_t lErr, char *myMsg)
{
    /* Caller's buffer is 1024 bytes, read as NUL-terminated CP932 text. */
    snprintf(myMsg, 1024, "BA-7N DLL error 0x%X", lErr);
    put_log("BA7N_DllErrMsg err=0x%X", lErr);
}
