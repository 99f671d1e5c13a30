// Stand-in fuer DalSemi.OneWire.Adapter.PortAdapter (Adapter DS9097U) der 1-Wire-Bibliothek von
// Dallas/Maxim. Statt eines Busses an der seriellen Schnittstelle steht je Schnittstelle ein
// Leser mit hoechstens einem Schluessel (iButton, 8 ROM-Bytes). Ein Test oder Werkzeug legt ihn
// mit PutKey(port, rom) auf und nimmt ihn mit RemoveKey(port) ab; die Suche findet ihn dann.
// Nur die Mitglieder, die GALVONIA.WaiterKey aufruft.
using System;
using System.Collections.Generic;
using System.Threading;

namespace DalSemi.OneWire.Adapter
{
    public enum OWSpeed
    {
        SPEED_REGULAR = 0
    }

    public class PortAdapter : IDisposable
    {
        private static readonly Dictionary<string, byte[]> schluessel = new Dictionary<string, byte[]>();
        private static readonly Dictionary<string, object> sperren = new Dictionary<string, object>();

        private readonly string portName;
        private readonly object sperre;
        private bool geschlossen;

        internal PortAdapter(string portName)
        {
            this.portName = portName;
            lock (sperren)
            {
                if (!sperren.TryGetValue(portName, out sperre))
                    sperren[portName] = sperre = new object();
            }
        }

        public OWSpeed Speed { get; set; }

        /// <summary>Legt einen Schluessel (8 ROM-Bytes) auf den Leser an dieser Schnittstelle.</summary>
        public static void PutKey(string portName, byte[] romId)
        {
            if (romId == null || romId.Length != 8)
                throw new ArgumentException("Eine ROM-Kennung hat 8 Bytes.", "romId");
            lock (schluessel)
                schluessel[portName] = (byte[])romId.Clone();
        }

        /// <summary>Nimmt den Schluessel vom Leser an dieser Schnittstelle.</summary>
        public static void RemoveKey(string portName)
        {
            lock (schluessel)
                schluessel.Remove(portName);
        }

        /// <summary>Alleiniger Zugriff auf den Bus dieser Schnittstelle; ohne Warten false, wenn ein anderer ihn hat.</summary>
        public bool BeginExclusive(bool blocking)
        {
            PruefeOffen();
            if (blocking)
            {
                Monitor.Enter(sperre);
                return true;
            }
            return Monitor.TryEnter(sperre);
        }

        public void EndExclusive()
        {
            if (Monitor.IsEntered(sperre))
                Monitor.Exit(sperre);
        }

        /// <summary>Schreibt die ROM-Kennung des ersten Geraets nach address[offset..]; false, wenn keins da ist.</summary>
        public bool GetFirstDevice(byte[] address, int offset)
        {
            PruefeOffen();
            byte[] rom;
            lock (schluessel)
            {
                if (!schluessel.TryGetValue(portName, out rom))
                    return false;
            }
            Array.Copy(rom, 0, address, offset, 8);
            return true;
        }

        /// <summary>Am Leser liegt hoechstens ein Schluessel: nach dem ersten gibt es keinen weiteren.</summary>
        public bool GetNextDevice(byte[] address, int offset)
        {
            PruefeOffen();
            return false;
        }

        /// <summary>Der Stand-in-Bus kennt nur Schluessel: die Suche findet ohnehin alle Geraete.</summary>
        public void SetSearchAllDevices()
        {
            PruefeOffen();
        }

        /// <summary>Die Suche nimmt ohnehin jede Familie.</summary>
        public void TargetAllFamilies()
        {
            PruefeOffen();
        }

        public void Dispose()
        {
            EndExclusive();
            geschlossen = true;
        }

        private void PruefeOffen()
        {
            if (geschlossen)
                throw new ObjectDisposedException("PortAdapter " + portName);
        }
    }
}
