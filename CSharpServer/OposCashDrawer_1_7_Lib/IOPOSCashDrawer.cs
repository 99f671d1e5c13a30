/*
 * Describes a COM cash-drawer interface that callers reach through its GUID, not through a class.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace OposCashDrawer_1_7_Lib
{
    [Guid("CCB91041-B81E-11D2-AB74-0040054C3719"), TypeIdentifier]
    [ComImport]
    public interface IOPOSCashDrawer
    {
        /// <summary>
        /// Calls dispatch by these DispId numbers, so each must equal the COM object's own
        /// identifier.
        /// </summary>
        [DispId(0x23)]
        int Close();
        [DispId(0x25)]
        int Open([In, MarshalAs(UnmanagedType.BStr)] string DeviceName);
        [DispId(60)]
        int OpenDrawer();

        bool DrawerOpened { [DispId(0x33)] get; }
    }
}
