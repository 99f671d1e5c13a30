using System;
using System.IO;

namespace ReadParamIniModul
{
    /// <summary>
    /// Liest den Abschnitt [HOGATEX] der PARAM.INI im Arbeitsverzeichnis, einmal, im Konstruktor.
    /// Schlüssel (Groß-/Kleinschreibung egal): PFADKASSE, HOGATEXPATH, HOGATEXCHARGEFILE,
    /// HOGATEXGUESTFILE, HOGAWG, HOGAWS, HOGAWA, HOGAPM, HOGACC. Der Wert ist der Text nach dem
    /// ersten '=', denn die Hoga-Listen bestehen selbst aus "id=code"-Paaren ("12=0400,13=0500").
    /// Fehlt die Datei oder ein Schlüssel, bleibt der Wert leer.
    /// </summary>
    public class ReadParamIni
    {
        private string sFilename = "PARAM.INI";
        private string sPfadKasse = string.Empty;
        private string sHogatexPath = string.Empty;
        private string sHogatexChargeFile = string.Empty;
        private string sHogatexGuestFile = string.Empty;
        private string sHogaWg = string.Empty;
        private string sHogaWs = string.Empty;
        private string sHogaWa = string.Empty;
        private string sHogaPm = string.Empty;
        private string sHogaCC = string.Empty;

        public ReadParamIni()
        {
            if (!File.Exists(sFilename)) return;

            string sCategory = string.Empty;
            using (StreamReader sr = File.OpenText(sFilename))
            {
                string sInput;
                while ((sInput = sr.ReadLine()) != null)
                {
                    sInput = sInput.Trim();
                    // Leerzeilen und REM-Zeilen überspringen
                    if (sInput == string.Empty || sInput.ToUpper().StartsWith("REM")) continue;

                    if (sInput.StartsWith("["))
                        sCategory = sInput.ToUpper();
                    else if (sCategory == "[HOGATEX]")
                        readParamValues(sInput);
                }
            }
        }

        private void readParamValues(string sInput)
        {
            int iPos = sInput.IndexOf('=');
            if (iPos < 0) return;

            string sValue = sInput.Substring(iPos + 1).Trim();
            switch (sInput.Substring(0, iPos).Trim().ToUpper())
            {
                case "PFADKASSE": sPfadKasse = sValue; break;
                case "HOGATEXPATH": sHogatexPath = sValue; break;
                case "HOGATEXCHARGEFILE": sHogatexChargeFile = sValue; break;
                case "HOGATEXGUESTFILE": sHogatexGuestFile = sValue; break;
                case "HOGAWG": sHogaWg = sValue; break;
                case "HOGAWS": sHogaWs = sValue; break;
                case "HOGAWA": sHogaWa = sValue; break;
                case "HOGAPM": sHogaPm = sValue; break;
                case "HOGACC": sHogaCC = sValue; break;
            }
        }

        /// <summary>Datenverzeichnis der Kasse, mit abschließendem Pfadtrenner.</summary>
        public string PfadKasse { get { return sPfadKasse; } }
        /// <summary>Austauschverzeichnis des Hotelprogramms, mit abschließendem Pfadtrenner.</summary>
        public string HogatexPath { get { return sHogatexPath; } }
        public string HogatexChargeFile { get { return sHogatexChargeFile; } }
        public string HogatexGuestFile { get { return sHogatexGuestFile; } }
        public string HogaWg { get { return sHogaWg; } }
        public string HogaWs { get { return sHogaWs; } }
        public string HogaWa { get { return sHogaWa; } }
        public string HogaPm { get { return sHogaPm; } }
        public string HogaCC { get { return sHogaCC; } }
    }
}
