/*
 * Stand-in for the user32.dll calls that Module1 makes and Mono does not provide (see README).
 * Mono looks for libuser32.so beside the .exe before its own fallback; the build compiles this
 * file to that name. Mono's Windows Forms has no Windows scroll bars or message queue behind a
 * window handle, so these answer as for a window without scroll bars: no position is kept, a
 * posted message is accepted and dropped, and a sent message returns 0.
 */
#include <stdint.h>

int GetScrollPos(void *hwnd, int bar) { return 0; }

int SetScrollPos(void *hwnd, int bar, int pos, int redraw) { return 0; }

int PostMessageA(void *hwnd, int msg, intptr_t wparam, intptr_t lparam) { return 1; }

intptr_t SendMessage(void *hwnd, int msg, intptr_t wparam, intptr_t lparam) { return 0; }
