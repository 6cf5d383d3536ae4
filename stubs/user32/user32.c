/*
 * user32.dll の代替（stub）。Windows の DLL はここでは手に入らないため、src/Functions.vb が
 * 宣言する MapVirtualKeyA と keybd_event だけを持ち、キーの押下と解放を XTest で X ディスプレイ
 * （環境変数 DISPLAY）に送る。扱うキーは英字・数字・Enter・Tab のみ。
 * Mono からは libuser32.dll.so として読み込まれる。
 */
#include <X11/Xlib.h>
#include <X11/keysym.h>
#include <X11/extensions/XTest.h>

static Display *display = NULL;

/* 仮想キーコードを X ディスプレイのキーコードにする（扱わないキーは 0） */
int MapVirtualKeyA(int code, int type)
{
    KeySym sym = NoSymbol;

    if (code >= 'A' && code <= 'Z')
        sym = XK_a + (code - 'A');
    else if (code >= '0' && code <= '9')
        sym = XK_0 + (code - '0');
    else if (code == 0x0D)
        sym = XK_Return;
    else if (code == 0x09)
        sym = XK_Tab;
    if (display == NULL)
        display = XOpenDisplay(NULL);
    if (sym == NoSymbol || display == NULL)
        return 0;
    return XKeysymToKeycode(display, sym);
}

/* キーを押す。dwFlags に KEYEVENTF_KEYUP（2）があれば離す */
void keybd_event(int vk, int scan, int flags, int extra)
{
    int keycode = MapVirtualKeyA(vk, 0);

    if (keycode == 0)
        return;
    XTestFakeKeyEvent(display, keycode, (flags & 2) == 0, CurrentTime);
    XFlush(display);
}
