/*
 * Stand-in for the Windows kernel32 console calls that ColorPause makes (GetStdHandle,
 * GetConsoleScreenBufferInfo, SetConsoleTextAttribute). Linux has no console text attributes:
 * an attribute becomes the ANSI colour sequence on the handle's stream, and the attribute that
 * GetConsoleScreenBufferInfo reports (the default, grey on black) restores the terminal default.
 * Mapped in by the dllmap of ColorPause.exe.config.
 */
#include <stdint.h>
#include <stdio.h>
#include <unistd.h>

#define STD_INPUT_HANDLE  (-10)
#define STD_OUTPUT_HANDLE (-11)
#define STD_ERROR_HANDLE  (-12)
#define DEFAULT_ATTRIBUTES 0x07

typedef struct { int16_t x, y; } COORD;
typedef struct { int16_t left, top, right, bottom; } SMALL_RECT;
typedef struct {
    COORD dwSize;
    COORD dwCursorPosition;
    uint16_t wAttributes;
    SMALL_RECT srWindow;
    COORD dwMaximumWindowSize;
} CONSOLE_SCREEN_BUFFER_INFO;

static uint16_t current = DEFAULT_ATTRIBUTES;

/* The handle is the file descriptor plus one, so that no handle is 0 or INVALID_HANDLE_VALUE. */
intptr_t GetStdHandle(int32_t std)
{
    switch (std) {
    case STD_INPUT_HANDLE: return 1;
    case STD_OUTPUT_HANDLE: return 2;
    case STD_ERROR_HANDLE: return 3;
    default: return -1;
    }
}

int32_t GetConsoleScreenBufferInfo(intptr_t handle, CONSOLE_SCREEN_BUFFER_INFO *info)
{
    if (handle < 2 || info == NULL) return 0;
    info->dwSize.x = 80; info->dwSize.y = 25;
    info->dwCursorPosition.x = 0; info->dwCursorPosition.y = 0;
    info->wAttributes = current;
    info->srWindow.left = 0; info->srWindow.top = 0;
    info->srWindow.right = 79; info->srWindow.bottom = 24;
    info->dwMaximumWindowSize.x = 80; info->dwMaximumWindowSize.y = 25;
    return 1;
}

/* Windows colour bits are blue=1, green=2, red=4; ANSI numbers them red=1, green=2, blue=4. */
static int ansi_colour(int bits)
{
    return ((bits & 4) ? 1 : 0) | ((bits & 2) ? 2 : 0) | ((bits & 1) ? 4 : 0);
}

int32_t SetConsoleTextAttribute(intptr_t handle, uint16_t attributes)
{
    char seq[32];
    int n, fg = attributes & 0x0F, bg = (attributes >> 4) & 0x0F;
    if (handle < 2) return 0;
    current = attributes;
    if (attributes == DEFAULT_ATTRIBUTES)
        n = snprintf(seq, sizeof seq, "\033[0m");
    else
        n = snprintf(seq, sizeof seq, "\033[%d;%dm",
                     (fg & 8 ? 90 : 30) + ansi_colour(fg), (bg & 8 ? 100 : 40) + ansi_colour(bg));
    return write((int)handle - 1, seq, (size_t)n) == n;
}
