/*
 * Checks that Mpr.Display returns 0 and that its row, attribute and text appear in the last line
 * of MProtocol.Display.txt in the test's base directory.
 */
using System;
using System.IO;
using System.Linq;
using MProtocol;
using Xunit;

namespace BackEnd.Tests.Devices
{
    // MProtocol: ueber Mpr gegen die Stand-in-Haelfte (Leser ohne Karte).
    public class MProtocolTests
    {
        [Fact]
        public void Display_gibt_Zeile_und_Text_an_den_Leser()
        {
            Mpr.Init();
            Mpr leser = new Mpr();
            Assert.Equal(0u, leser.Display(0, 2, "Karte auflegen"));

            string datei = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MProtocol.Display.txt");
            // Only the last line is read, so any earlier lines in the file are ignored.
            string zeile = File.ReadAllLines(datei).Last();
            Assert.Contains(" Zeile 2 Attr 00 ", zeile);
            Assert.EndsWith(": Karte auflegen", zeile);
        }
    }
}
