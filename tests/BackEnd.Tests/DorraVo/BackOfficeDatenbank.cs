using System;
using System.IO;
using DorraVo;

namespace BackEnd.Tests.DorraVo
{
    // Frische Back-office-Datenbank, angelegt durch den eigenen Start des Codes: ein neuer Ordner
    // (Ordner) mit PARAM.INI und Datenordner, darauf clsSqlHandler.OpenDatabase(1), das die Datenbank
    // und alle Tabellen erstellt. Der Ordner liegt im aktuellen Verzeichnis und PARAM.INI nennt ihn
    // relativ (".\NAME\"), denn readParam schreibt die Werte groß und kahelp schneidet den Datenpfad
    // am letzten Backslash ab. Der Datenordner liegt unter PSQL, wie die Masken ihn erwarten (die
    // Berichte liegen neben dem letzten "PSQL" des Datenpfads). SqlHandler ist danach geöffnet
    // (ErrorNumber 0 bei Erfolg).
    public sealed class BackOfficeDatenbank : IDisposable
    {
        public string Ordner { get; private set; }
        public string Datenbank { get; private set; }
        public string DatenPfad { get { return Path.Combine(Ordner, "PSQL", "DATA"); } }
        public clsSqlHandler SqlHandler { get; private set; }

        public BackOfficeDatenbank() : this("001") { }

        public BackOfficeDatenbank(string WSNR)
        {
            Datenbank = "BO" + Guid.NewGuid().ToString("N").Substring(0, 10).ToUpperInvariant();
            Ordner = Path.Combine(Directory.GetCurrentDirectory(), Datenbank);
            Directory.CreateDirectory(DatenPfad);
            // kalog schreibt seine Kopie nach c:\mfserver (unter Mono im aktuellen Verzeichnis)
            Directory.CreateDirectory(Path.Combine("c:", "mfserver"));
            File.WriteAllText(Path.Combine(Ordner, "PARAM.INI"),
                "[SYSTEM]\r\nPRSTART=.\\" + Datenbank + "\\\r\n" +
                "[SQL]\r\nSQLSERVER=localhost\r\nSQLDATENBANK=" + Datenbank + ";.\\" + Datenbank + "\\PSQL\\DATA\r\n");
            SqlHandler = new clsSqlHandler(WSNR, 1, Ordner);
            SqlHandler.OpenDatabase(1);
        }

        public void Dispose()
        {
            SqlHandler.CloseDB_Connection();
            try { Directory.Delete(Ordner, true); } catch (IOException) { } catch (UnauthorizedAccessException) { }
        }
    }
}
