using System;
using System.Runtime.InteropServices;

namespace GALVONIA.WaiterKey
{
    /// <summary>
    /// Interface for the ALOHA waiter key driver
    /// </summary>
    [Guid("FA3697EA-58A2-4AE5-BA9D-92B1573ED8D9")]
    public interface IWaiterKeyDriver
    {
        /// <summary>
        /// DispIds fix the late-bound member identities. COMPort is read-only through COM, so the
        /// port is set only through Start.
        /// </summary>
        [DispId(1)]
        bool IsRunning { get;}
        [DispId(2)]
        String COMPort { get; }
        [DispId(3)]
        int ReadInterval { get; set; }        
        [DispId(4)]
        Byte[] CurrentKey { get; }
        [DispId(5)]
        void Start(String comPort);
        [DispId(6)]
        void Stop();
        [DispId(7)]
        String Version { get; }        
        [DispId(8)]
        StateTypes State { get; }
    }

    /// <summary>
    /// Enumeration of the different waiter key actions
    /// </summary>
    [Guid("538FE315-242B-4438-A4F1-75488A352BCD")]
    public enum WaiterKeyActionType
    {
        /// <summary>
        /// Numeric values cross the COM boundary and must not be renumbered.
        /// </summary>
        Insert = 0,
        Remove = 1
    }
    /// <summary>
    /// Enumerator of the different states of the driver
    /// </summary>
    [Guid("29DAEBE8-7B4E-436C-B3D1-19F4E218295F")]
    public enum StateTypes
    {
        /// <summary>
        /// Uninitialized is the default state until Start or Stop first sets a state.
        /// </summary>
        Uninitialized = 0,
        Connecting = 1,
        Connected = 2,
        Disconnecting = 3,
        Disconnected = 4,
    }
    /// <summary>
    /// Event handler interface
    /// </summary>
    [Guid("0E60F70C-6CDF-4F44-AAFA-D3D92CC4C5B9"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IWaiterKeyDriverEvents
    {
        [DispId(1)]
        void OnError(Object sender , ErrorEventArgs e);
        [DispId(2)]
        void WaiterKeyEvent(Object sender , WaiterKeyActionEventArgs e);
        [DispId(3)]
        void StateChanged(Object sender, EventArgs e);
        
    }
   
}
