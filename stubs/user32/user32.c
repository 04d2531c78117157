/* Stand-in for the Windows user32 functions the parts import (GetDesktopWindow, MessageBox,
   SetFocus, PostMessageA). Built by the interop.ValvaVik project as libuser32.so, which Mono
   finds for "user32" and "user32.dll" next to the assemblies. There is no Windows desktop here:
   a message box is written to standard error and answered with its default button; focus and
   posted messages cannot reach the process's windows, so those calls report that nothing was
   done. */
#include <stdio.h>
#include <stdint.h>
#include <wchar.h>

typedef void *HWND;

HWND GetDesktopWindow(void)
{
    return (HWND)0;
}

/* The id of the button a message box of this type answers with: its default button. */
static int default_answer(unsigned int type)
{
    static const int buttons[6][3] = {
        {1, 1, 1},   /* MB_OK: IDOK */
        {1, 2, 2},   /* MB_OKCANCEL: IDOK, IDCANCEL */
        {3, 4, 5},   /* MB_ABORTRETRYIGNORE */
        {6, 7, 2},   /* MB_YESNOCANCEL: IDYES, IDNO, IDCANCEL */
        {6, 7, 7},   /* MB_YESNO */
        {4, 2, 2}    /* MB_RETRYCANCEL */
    };
    unsigned int kind = type & 0x0F, def = (type >> 8) & 0x0F;
    if (kind > 5) kind = 0;
    if (def > 2) def = 0;
    return buttons[kind][def];
}

/* Mono passes UTF-16 strings for CharSet.Unicode. */
static void put_utf16(const uint16_t *s)
{
    if (!s) return;
    for (; *s; s++) {
        unsigned int c = *s;
        if (c < 0x80) fputc((int)c, stderr);
        else if (c < 0x800) { fputc(0xC0 | (c >> 6), stderr); fputc(0x80 | (c & 0x3F), stderr); }
        else { fputc(0xE0 | (c >> 12), stderr); fputc(0x80 | ((c >> 6) & 0x3F), stderr); fputc(0x80 | (c & 0x3F), stderr); }
    }
}

int MessageBoxW(HWND hwnd, const uint16_t *text, const uint16_t *caption, unsigned int type)
{
    fputs("[MessageBox] ", stderr);
    put_utf16(caption);
    fputs(": ", stderr);
    put_utf16(text);
    fputc('\n', stderr);
    fflush(stderr);
    return default_answer(type);
}

int MessageBox(HWND hwnd, const uint16_t *text, const uint16_t *caption, unsigned int type)
{
    return MessageBoxW(hwnd, text, caption, type);
}

int MessageBoxA(HWND hwnd, const char *text, const char *caption, unsigned int type)
{
    fprintf(stderr, "[MessageBox] %s: %s\n", caption ? caption : "", text ? text : "");
    fflush(stderr);
    return default_answer(type);
}

/* Returns the window that had the focus before: none known here. */
intptr_t SetFocus(intptr_t hwnd)
{
    return 0;
}

/* Returns FALSE: the message was not posted. */
int PostMessageA(intptr_t hwnd, unsigned int msg, intptr_t wparam, intptr_t lparam)
{
    return 0;
}
