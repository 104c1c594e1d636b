/* Stand-in for Windows' user32.dll, which is not on these machines: it exports the two functions
   that the plug-in calls and prints each call as one line instead of delivering it. */
#include <stdint.h>
#include <stdio.h>

intptr_t PostMessageA(intptr_t hwnd, intptr_t msg, intptr_t wParam, intptr_t lParam)
{
    printf("PostMessageA hwnd=0x%llX msg=0x%llX wParam=0x%llX lParam=0x%llX\n", (unsigned long long)hwnd,
           (unsigned long long)msg, (unsigned long long)wParam, (unsigned long long)lParam);
    fflush(stdout);
    return 1;
}

void keybd_event(uint8_t bVk, uint8_t bScan, int32_t dwFlags, int32_t dwExtraInfo)
{
    printf("keybd_event bVk=0x%X bScan=0x%X dwFlags=0x%X dwExtraInfo=0x%X\n", bVk, bScan,
           (unsigned)dwFlags, (unsigned)dwExtraInfo);
    fflush(stdout);
}
