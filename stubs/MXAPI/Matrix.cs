// Stand-in fuer die Dongle-API "MXAPI" (Klassen Matrix und Matrix64) des Dongle-Herstellers,
// deren native DLLs hier nicht zu haben sind. Ein Lizenzgeraet: der Stand-in findet nie einen
// Dongle, weder am LPT-Port noch an USB noch ueber MatrixNet. Jeder Zugriff auf einen Dongle
// liefert FEHLER_KEIN_DONGLE. Nur die Mitglieder, die 025_matrix aufruft.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

namespace MXAPI
{
    public static class Matrix
    {
        /// <summary>Kein Dongle mit dieser Nummer an diesem Port (es gibt hier keinen).</summary>
        public const short FEHLER_KEIN_DONGLE = -1;
        /// <summary>Kein MatrixNet-Server erreichbar bzw. nicht konfiguriert.</summary>
        public const short FEHLER_KEIN_NETZSERVER = -2;

        private static short nNetzModus;
        private static string sNetzKonfig;

        public static short Init_MatrixAPI() { return 0; }

        public static short Release_MatrixAPI() { return 0; }

        /// <summary>Version dieses Stand-ins (1.0), Major in den oberen 16 Bit, Minor in den unteren.</summary>
        public static int GetVersionAPI() { return (1 << 16) | 0; }

        /// <summary>Adresse des LPT-Ports Nr. nPort (1..3) laut /proc/ioports, 0 wenn es ihn nicht gibt.</summary>
        public static short GetPortAdr(short nPort)
        {
            List<short> adressen = LptAdressen();
            if (nPort < 1 || nPort > adressen.Count)
                return 0;
            return adressen[nPort - 1];
        }

        /// <summary>Es steckt nirgends ein Dongle.</summary>
        public static short Dongle_Count(short nPort) { return 0; }

        /// <summary>
        /// Fuellt je gefundenem LPT-Port (hoechstens 3) einen DNGINFO-Eintrag, ohne Dongles, und gibt
        /// die Zahl der Ports zurueck.
        /// </summary>
        public static unsafe short Dongle_FindEx(DNGINFO* pBuffer)
        {
            List<short> adressen = LptAdressen();
            short n = (short)Math.Min(adressen.Count, 3);
            for (short i = 0; i < n; i++)
            {
                pBuffer[i].LPT_Nr = (short)(i + 1);
                pBuffer[i].LPT_Adr = adressen[i];
                pBuffer[i].DNG_Cnt = 0;
            }
            return n;
        }

        public static short Dongle_MemSize(short nDongle, short nPort) { return FEHLER_KEIN_DONGLE; }

        public static int Dongle_Version(short nDongle, short nPort) { return FEHLER_KEIN_DONGLE; }

        public static int Dongle_ReadSerNr(int nUserCode, short nDongle, short nPort) { return FEHLER_KEIN_DONGLE; }

        public static short Dongle_ReadData(int nUserCode, ref int nDaten, short nAnzahl, short nDongle, short nPort) { return FEHLER_KEIN_DONGLE; }

        public static short Dongle_WriteData(int nUserCode, ref int nDaten, short nAnzahl, short nDongle, short nPort) { return FEHLER_KEIN_DONGLE; }

        public static short Dongle_EncryptData(int nUserCode, ref int nDaten, short nDongle, short nPort) { return FEHLER_KEIN_DONGLE; }

        public static short Dongle_DecryptData(int nUserCode, ref int nDaten, short nDongle, short nPort) { return FEHLER_KEIN_DONGLE; }

        /// <summary>Modus 1 merkt sich die Konfigurationsdatei, Modus 0 schliesst die Verbindung.</summary>
        public static unsafe short SetConfig_MatrixNet(short nModus, char* szDatei)
        {
            nNetzModus = nModus;
            sNetzKonfig = (nModus != 0 && szDatei != null) ? new string(szDatei) : null;
            return 0;
        }

        /// <summary>Ohne MatrixNet-Server gibt es keinen Netz-Dongle: jede Anmeldung wird abgelehnt.</summary>
        public static short LogIn_MatrixNet(int nUserCode, short nAppSlot, short nDongle)
        {
            return (nNetzModus == 0 || sNetzKonfig == null) ? FEHLER_KEIN_NETZSERVER : FEHLER_KEIN_DONGLE;
        }

        public static short LogOut_MatrixNet(int nUserCode, short nAppSlot, short nDongle)
        {
            return LogIn_MatrixNet(nUserCode, nAppSlot, nDongle);
        }

        /// <summary>Startadressen der Parallelports ("parport") aus /proc/ioports; leer, wo es die Datei nicht gibt.</summary>
        internal static List<short> LptAdressen()
        {
            List<short> adressen = new List<short>();
            try
            {
                if (!File.Exists("/proc/ioports"))
                    return adressen;
                foreach (string zeile in File.ReadAllLines("/proc/ioports"))
                {
                    // Form: "  0378-037a : parport0"
                    int p = zeile.IndexOf(':');
                    if (p < 0 || !zeile.Substring(p + 1).Trim().StartsWith("parport"))
                        continue;
                    string von = zeile.Substring(0, p).Trim().Split('-')[0];
                    adressen.Add((short)int.Parse(von, NumberStyles.HexNumber));
                }
            }
            catch (Exception)
            {
            }
            return adressen;
        }
    }

    /// <summary>Die 64-Bit-Eintraege der API; sie verhalten sich wie die von Matrix.</summary>
    public static class Matrix64
    {
        public static short Init_MatrixAPI() { return Matrix.Init_MatrixAPI(); }
        public static short Release_MatrixAPI() { return Matrix.Release_MatrixAPI(); }
        public static int GetVersionAPI() { return Matrix.GetVersionAPI(); }
        public static int GetPortAdr(short nPort) { return Matrix.GetPortAdr(nPort); }
        public static short Dongle_Count(short nPort) { return Matrix.Dongle_Count(nPort); }
        public static unsafe short Dongle_FindEx(DNGINFO* pBuffer) { return Matrix.Dongle_FindEx(pBuffer); }
        public static short Dongle_MemSize(short nDongle, short nPort) { return Matrix.Dongle_MemSize(nDongle, nPort); }
        public static int Dongle_Version(short nDongle, short nPort) { return Matrix.Dongle_Version(nDongle, nPort); }
        public static int Dongle_ReadSerNr(int nUserCode, short nDongle, short nPort) { return Matrix.Dongle_ReadSerNr(nUserCode, nDongle, nPort); }
        public static short Dongle_ReadData(int nUserCode, ref int nDaten, short nAnzahl, short nDongle, short nPort) { return Matrix.Dongle_ReadData(nUserCode, ref nDaten, nAnzahl, nDongle, nPort); }
        public static short Dongle_WriteData(int nUserCode, ref int nDaten, short nAnzahl, short nDongle, short nPort) { return Matrix.Dongle_WriteData(nUserCode, ref nDaten, nAnzahl, nDongle, nPort); }
        public static short Dongle_EncryptData(int nUserCode, ref int nDaten, short nDongle, short nPort) { return Matrix.Dongle_EncryptData(nUserCode, ref nDaten, nDongle, nPort); }
        public static unsafe short SetConfig_MatrixNet(short nModus, char* szDatei) { return Matrix.SetConfig_MatrixNet(nModus, szDatei); }
        public static short LogIn_MatrixNet(int nUserCode, short nAppSlot, short nDongle) { return Matrix.LogIn_MatrixNet(nUserCode, nAppSlot, nDongle); }
        public static short LogOut_MatrixNet(int nUserCode, short nAppSlot, short nDongle) { return Matrix.LogOut_MatrixNet(nUserCode, nAppSlot, nDongle); }
    }
}
