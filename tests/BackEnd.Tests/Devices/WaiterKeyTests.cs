/*
 * Starts WaiterKeyDriver on the first serial port the machine reports. Through PortAdapter it
 * places a key with a given ROM and then removes it. The event handler collects every event under
 * a lock and signals an AutoResetEvent, so each WaitOne consumes exactly one event: first Insert,
 * then Remove. The second test checks that invalid port names throw, report an error through
 * OnError, and leave the driver without a port and not running.
 */
using System;
using System.Collections.Generic;
using System.IO.Ports;
using System.Threading;
using DalSemi.OneWire.Adapter;
using GALVONIA.WaiterKey;
using Xunit;

namespace BackEnd.Tests.Devices
{
    // GALVONIA.WaiterKey: der Treiber pollt den Stand-in stubs/DalSemi.OneWire (ein Schluessel, auflegen/abnehmen).
    public class WaiterKeyTests
    {
        private static string SeriellerPort()
        {
            string[] ports = SerialPort.GetPortNames();
            // With no serial port at all, the test fails here with a clear message instead of
            // inside the driver.
            Assert.True(ports.Length > 0, "Kein serieller Port auf diesem Rechner (SerialPort.GetPortNames ist leer).");
            return ports[0];
        }

        [Fact]
        public void SchluesselAuflegenUndAbnehmen_meldetInsertUndRemove()
        {
            string port = SeriellerPort();
            byte[] rom = { 0x01, 0x11, 0x22, 0x33, 0x44, 0x55, 0x66, 0xCC };
            List<WaiterKeyActionEventArgs> ereignisse = new List<WaiterKeyActionEventArgs>();
            AutoResetEvent signal = new AutoResetEvent(false);

            using (WaiterKeyDriver treiber = new WaiterKeyDriver())
            {
                // A short read interval keeps both events well within the 5-second waits.
                treiber.ReadInterval = 20;
                treiber.WaiterKeyEvent += (s, e) => { lock (ereignisse) ereignisse.Add(e); signal.Set(); };
                treiber.Start(port);
                Assert.Equal(StateTypes.Connected, treiber.State);

                PortAdapter.PutKey(port, rom);
                Assert.True(signal.WaitOne(5000), "kein Insert");
                // The event text is the action followed by the ROM bytes in reverse order as hex:
                // 01,11,…,CC becomes CC66554433221101.
                Assert.Equal("Insert-CC66554433221101", ereignisse[0].ToString());
                Assert.Equal(ereignisse[0].WaiterKeyId, treiber.CurrentKey);

                PortAdapter.RemoveKey(port);
                Assert.True(signal.WaitOne(5000), "kein Remove");
                Assert.Equal(WaiterKeyActionType.Remove, ereignisse[1].Type);
                // Der Treiber vergisst den Schlüssel erst nach dem Remove-Ereignis.
                Assert.True(SpinWait.SpinUntil(() => treiber.CurrentKey == null, 5000));
                // Exactly two events: the removal caused no second Remove and no repeated Insert.
                Assert.Equal(2, ereignisse.Count);
            }
        }

        [Fact]
        public void Start_ungueltigerPort_wirftUndMeldetFehler()
        {
            using (WaiterKeyDriver treiber = new WaiterKeyDriver())
            {
                List<ErrorEventArgs> fehler = new List<ErrorEventArgs>();
                treiber.OnError += (s, e) => fehler.Add(e);

                // Assert.Throws checks the exact type, so the blank name must raise
                // ArgumentException itself and not its subclass ArgumentOutOfRangeException.
                Assert.Throws<ArgumentOutOfRangeException>(() => treiber.Start("LPT1"));
                Assert.Throws<ArgumentOutOfRangeException>(() => treiber.Start("COM99"));
                Assert.Throws<ArgumentException>(() => treiber.Start("  "));

                // Each of the three failed starts raised OnError once, in addition to throwing.
                Assert.Equal(3, fehler.Count);
                Assert.Null(treiber.COMPort);
                Assert.False(treiber.IsRunning);
            }
        }
    }
}
