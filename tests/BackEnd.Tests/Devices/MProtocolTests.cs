using System;
using System.IO;
using System.Linq;
using MProtocol;
using Xunit;

namespace BackEnd.Tests.Devices
{
    // 028 MProtocol: ueber Mpr/Mpu gegen die Stand-in-Haelfte (Leser ohne Karte).
    // Eine Klasse: die Bibliothek hat einen statischen Zustand (Init/Exit), xunit fuehrt die Tests einer Klasse nacheinander aus.
    public class MProtocolTests
    {
        [Fact]
        public void Init_About_Exit()
        {
            Assert.Equal(0u, Mpr.Init("Leser"));
            Assert.NotEqual(0u, Mpr.About());
            Assert.Equal(0u, Mpr.Exit());
            Assert.NotEqual(0u, new Mpr().Flush());
        }

        [Fact]
        public void Display_schreibtZeile_LedNurUntere8Bit()
        {
            Mpr.Init();
            Mpr leser = new Mpr();
            Assert.Equal(0u, leser.ReaderState(0x1FF));
            Assert.Equal(0u, leser.Display(0, 2, "Karte auflegen"));

            string datei = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MProtocol.Display.txt");
            string zeile = File.ReadAllLines(datei).Last();
            Assert.EndsWith("Zeile 2 Attr 00 LED FF: Karte auflegen", zeile);
        }

        [Fact]
        public void WriteField_ohneKarte_Fehler()
        {
            Mpr.Init();
            Mpr leser = new Mpr();
            Assert.NotEqual(0u, leser.WriteField(1, 0, 0, 8, 42));
            Assert.NotEqual(0u, leser.SetUsedBytes(16));
        }

        [Fact]
        public void Geraetesuche_LeserAnUsb_keinerAnCom()
        {
            Assert.False(Mpr.ComChk(1));
            Assert.Equal(1u, Mpr.UsbDev());
            Assert.NotEqual(0u, Mpr.UsbSnr(0));
        }

        [Fact]
        public void Mpu_Bits_und_Datum()
        {
            uint v = Mpu.SetBit(0, 3);
            Assert.True(Mpu.TstBit(v, 3));
            Assert.Equal(0u, Mpu.DelBit(v, 3));
            Assert.Equal((ushort)0x70, Mpu.Mask(4, 3));
            Assert.Equal(31u | (12u << 5) | (24u << 9), Mpu.EncodeDate(31, 12, 2024));
        }
    }
}
