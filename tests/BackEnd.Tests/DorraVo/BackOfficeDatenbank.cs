using System;
using System.IO;
using System.Threading;
using DorraVo;

namespace BackEnd.Tests.DorraVo
{
    // Frische Back-office-Datenbank, angelegt durch den eigenen Start des Codes: ein neuer Ordner
    // (Ordner) mit PARAM.INI und Datenordner PSQL (die Masken suchen ihre Reports neben dem
    // letzten "PSQL" des Datenpfads), darauf clsSqlHandler.OpenDatabase(1), das die Datenbank
    // und alle Tabellen erstellt. Der Ordner liegt im aktuellen Verzeichnis und PARAM.INI nennt ihn
    // relativ (".\NAME\"), denn readParam schreibt die Werte groß und kahelp schneidet den Datenpfad
    // am letzten Backslash ab. SqlHandler ist danach geöffnet (ErrorNumber 0 bei Erfolg); die
    // Arbeitsstation ist 001, wenn der Test keine andere nennt. Tests mit dieser Datenbank laufen in der Sammlung "BackOfficeDatenbank"
    // nacheinander (Mono 6.8 stürzt gelegentlich ab, wenn mehrere Threads zugleich dieselben
    // Assemblies laden).
    public sealed class BackOfficeDatenbank : IDisposable
    {
        private static int iArbeitsstation = new Random().Next(100, 800);

        public string Ordner { get; private set; }
        public string WSNR { get; private set; }
        public string Datenbank { get; private set; }
        public string DatenPfad { get { return Path.Combine(Ordner, "PSQL"); } }
        public clsSqlHandler SqlHandler { get; private set; }

        public BackOfficeDatenbank() : this("001") { }

        public BackOfficeDatenbank(string WSNR)
        {
            this.WSNR = WSNR;
            Datenbank = "BO" + Guid.NewGuid().ToString("N").Substring(0, 10).ToUpperInvariant();
            Ordner = Path.Combine(Directory.GetCurrentDirectory(), Datenbank);
            Directory.CreateDirectory(DatenPfad);
            // die ausgelieferten Berichtsvorlagen (run/Reports, im Testordner unter Reports) neben PSQL
            Directory.CreateDirectory(Path.Combine(Ordner, "Reports"));
            foreach (string vorlage in Directory.GetFiles("Reports", "*.mrt"))
                File.Copy(vorlage, Path.Combine(Ordner, "Reports", Path.GetFileName(vorlage)));
            // kalog schreibt seine Kopie nach c:\mfserver (unter Mono im aktuellen Verzeichnis)
            Directory.CreateDirectory(Path.Combine("c:", "mfserver"));
            File.WriteAllText(Path.Combine(Ordner, "PARAM.INI"),
                "[SYSTEM]\r\nPRSTART=.\\" + Datenbank + "\\\r\n" +
                "[SQL]\r\nSQLSERVER=localhost\r\nSQLDATENBANK=" + Datenbank + ";.\\" + Datenbank + "\\PSQL\r\n");
            SqlHandler = new clsSqlHandler(WSNR, 1, Ordner);
            SqlHandler.OpenDatabase(1);
        }

        internal static string NeueArbeitsstation()
        {
            return Interlocked.Increment(ref iArbeitsstation).ToString();
        }

        public void Dispose()
        {
            SqlHandler.CloseDB_Connection();
            try { Directory.Delete(Ordner, true); } catch (IOException) { } catch (UnauthorizedAccessException) { }
        }
    }
}
