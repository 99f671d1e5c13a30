// Stand-in fuer DalSemi.OneWire.AccessProvider der 1-Wire-Bibliothek von Dallas/Maxim: liefert
// den Adapter DS9097U an einer Schnittstelle. Nur was GALVONIA.WaiterKey aufruft.
using System;
using DalSemi.OneWire.Adapter;

namespace DalSemi.OneWire
{
    public static class AccessProvider
    {
        /// <summary>Nur der serielle Adapter "{DS9097U}" ist da; jeder andere Name ist unbekannt.</summary>
        public static PortAdapter GetAdapter(string adapterName, string portName)
        {
            if (adapterName != "{DS9097U}")
                throw new ArgumentException(String.Format("1-Wire-Adapter '{0}' unbekannt.", adapterName), "adapterName");
            if (String.IsNullOrEmpty(portName))
                throw new ArgumentException("Keine Schnittstelle angegeben.", "portName");
            return new PortAdapter(portName);
        }
    }
}
