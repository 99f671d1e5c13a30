// Stand-in fuer die fehlende Haelfte der partiellen Klassen Mpr, Mpr.Blk, Mpr.Map und Mpu: dort
// standen die [DllImport]-Deklarationen der nativen Leser-Bibliothek (Mns*, Mnp*, Mpc*, Mpu*; der
// DLL-Name ist nicht bekannt) und Blk.Make/Map.Make. Als Haelfte einer partiellen Klasse muss sie
// in diesem Teil stehen. Statt der DLL stehen hier verwaltete Methoden gleichen Namens fuer einen
// Leser ohne Karte:
// - ein Leser an USB (Geraet 0), keiner an einer COM-Schnittstelle;
// - LEDs und Anzeige nehmen an, was gesendet wird; jede Anzeigezeile wird an
//   MProtocol.Display.txt neben dem Programm angehaengt, damit man sie lesen kann;
// - alles, was eine Karte braucht (Felder, Blockattribute, Quittung), meldet MP_KEINE_KARTE;
// - die Mpu-Bit- und Datumsfunktionen rechnen wirklich.
using System;
using System.IO;

namespace MProtocol
{
   public partial class Mpr
   {
      internal const uint MP_OK = 0;
      internal const uint MP_NICHT_INITIALISIERT = 1;
      internal const uint MP_KEINE_KARTE = 2;

      /// <summary>Version des Stand-ins (1.00).</summary>
      internal const uint MP_VERSION = 0x0100;

      /// <summary>Seriennummer des einen Stand-in-Lesers an USB.</summary>
      internal const uint MP_USB_SNR = 1;

      private static bool bInit;
      private static byte cLedZustand;

      private static uint Zustand()
      {
         return bInit ? MP_OK : MP_NICHT_INITIALISIERT;
      }

      // --- Karte (Mns*): ohne Karte nichts zu schreiben ---

      private static uint MnsWriteField(uint nHnd, uint nTyp, uint nNum, uint nOfs, uint nSiz, uint nVal)
      {
         return bInit ? MP_KEINE_KARTE : MP_NICHT_INITIALISIERT;
      }

      private static uint MnsSetBlockAttr(uint nHnd, uint nNum, byte cTyp, byte cAtr)
      {
         return bInit ? MP_KEINE_KARTE : MP_NICHT_INITIALISIERT;
      }

      private static uint MnsSetUsedBytes(uint nHnd, ushort wUse)
      {
         return bInit ? MP_KEINE_KARTE : MP_NICHT_INITIALISIERT;
      }

      // --- Leser (Mnp*) ---

      private static uint MnpWaitAck(uint nHnd, uint nSec)
      {
         // Ohne Karte kommt keine Quittung.
         return bInit ? MP_KEINE_KARTE : MP_NICHT_INITIALISIERT;
      }

      private static uint MnpFlush(uint nHnd)
      {
         return Zustand();
      }

      private static uint MnpReaderState(uint nHnd, byte cLed)
      {
         if (!bInit)
            return MP_NICHT_INITIALISIERT;
         cLedZustand = cLed;
         return MP_OK;
      }

      private static unsafe uint MnpDisplay(uint nHnd, byte cAtr, int nLin, sbyte* sTxt)
      {
         if (!bInit)
            return MP_NICHT_INITIALISIERT;
         string sZeile = (sTxt == null) ? String.Empty : new string(sTxt);
         File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MProtocol.Display.txt"),
            String.Format("{0:yyyy-MM-dd HH:mm:ss} Zeile {1} Attr {2:X2} LED {3:X2}: {4}{5}", DateTime.Now, nLin, cAtr, cLedZustand, sZeile, Environment.NewLine));
         return MP_OK;
      }

      private static uint MnpAbout()
      {
         return MP_VERSION;
      }

      private static unsafe uint MnpInit(sbyte* sNam)
      {
         bInit = true;
         return MP_OK;
      }

      private static uint MnpExit()
      {
         bInit = false;
         return MP_OK;
      }

      private static unsafe uint MnpGetIndx(sbyte* sStr)
      {
         // Der Stand-in kennt keine Namen: jeder ist unbekannt.
         return UInt32.MaxValue;
      }

      private static uint MnpClose(uint nHnd)
      {
         return Zustand();
      }

      // --- Geraetesuche (Mpc*) ---

      private static uint MpcComChk(uint nCom)
      {
         return 0;
      }

      private static uint MpcUsbDev()
      {
         return 1;
      }

      private static uint MpcUsbSnr(uint nDev)
      {
         return (nDev == 0) ? MP_USB_SNR : 0;
      }

      public partial class Blk
      {
         /// <summary>Liest 2 Kopf- und 8 Datenbytes aus dem Abbild.</summary>
         private unsafe void Make(byte* pImg)
         {
            aHdr = new byte[2];
            aBlk = new byte[8];
            for (int i = 0; i < 2; i++)
               aHdr[i] = pImg[i];
            for (int i = 0; i < 8; i++)
               aBlk[i] = pImg[2 + i];
         }
      }

      public partial class Map
      {
         /// <summary>Liest die 10 Bytes der Belegungstabelle aus dem Abbild.</summary>
         private unsafe void Make(byte* pBuf)
         {
            aMap = new byte[10];
            for (int i = 0; i < 10; i++)
               aMap[i] = pBuf[i];
         }
      }
   }

   public partial class Mpu
   {
      private static uint MpuAND(uint a, uint b) { return a & b; }

      private static uint MpuOR(uint a, uint b) { return a | b; }

      private static uint MpuXOR(uint a, uint b) { return a ^ b; }

      private static uint MpuSHL(uint v, int n) { return v << n; }

      private static uint MpuSHR(uint v, int n) { return v >> n; }

      private static uint MpuSetBit(uint v, int n) { return v | (1u << n); }

      private static uint MpuDelBit(uint v, int n) { return v & ~(1u << n); }

      private static uint MpuGetBit(uint v, int n) { return (v >> n) & 1u; }

      private static bool MpuTstBit(uint v, int n) { return MpuGetBit(v, n) != 0; }

      /// <summary>s gesetzte Bits ab Bit o, z.B. Mask(4, 3) = 0x0070.</summary>
      private static ushort MpuMask(int o, int s) { return (ushort)(((1u << s) - 1) << o); }

      /// <summary>
      /// Gepacktes Datum in 16 Bit: Tag in Bit 0-4, Monat in Bit 5-8, Jahr (zweistellig) in Bit 9-15.
      /// </summary>
      private static uint MpuEncodeDate(uint d, uint m, uint y)
      {
         return (d & 0x1F) | ((m & 0x0F) << 5) | ((y % 100) << 9);
      }

      private static uint MpuSystemDate()
      {
         DateTime heute = DateTime.Today;
         return MpuEncodeDate((uint)heute.Day, (uint)heute.Month, (uint)heute.Year);
      }
   }
}
