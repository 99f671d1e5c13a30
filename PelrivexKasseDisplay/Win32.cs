/*
 * Imports GetWindowLong from user32 together with the style index and scroll-bar flags, so that a
 * window's style value can be read and masked with these flags.
 */
using System;
using System.Runtime.InteropServices;

namespace Pelrivex.Kasse.Display
{
    public class Win32
    {
        public const int GWL_STYLE = -16;
        public const int WS_VSCROLL = 0x00200000;
        public const int WS_HSCROLL = 0x00100000;

        [DllImport("user32.dll", SetLastError = true)]
        public static extern int GetWindowLong(IntPtr hWnd, int nIndex);

    }
}
