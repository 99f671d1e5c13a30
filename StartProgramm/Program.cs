using System;
using System.IO;
using System.Windows.Forms;
using DorraVo;
using kalog;
using readParam;

namespace StartProgramm
{
    static class Program
    {
        /// <summary>
        /// Start des Back office aus dem Arbeitsverzeichnis (PARAM.INI): Arbeitsstation aus der
        /// Befehlszeile (sonst 001), Datenbank öffnen bzw. anlegen, dann die Hauptmaske.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            string sWSNR = args.Length > 0 ? args[0] : "001";

            // Modus 1: allgemeines Öffnen der Datenbank mit Prüfung aller Tabellen
            clsSqlHandler sqlHandler = new clsSqlHandler(sWSNR, 1);
            if (sqlHandler.ErrorNumber == 0)
                sqlHandler.OpenDatabase(1);
            if (sqlHandler.ErrorNumber != 0)
            {
                clsKalog log = new clsKalog(sWSNR, Directory.GetCurrentDirectory(), null);
                log.Show_MessageBox(clsKalog.enumTabellen.Start, "Die Datenbank konnte nicht geöffnet werden (Fehler " + sqlHandler.ErrorNumber + ").\n" +
                    "Näheres steht im Logbuch KALOG" + sWSNR + ".LOG.", MessageBoxButtons.OK);
                return;
            }

            Grunddaten.Anlegen(sqlHandler, sWSNR);

            // Ohne Anmeldung arbeitet das Back office auf Passwortebene 1 (Chef)
            sqlHandler.PasswortEbeneAktiv = 1;

            // Startdatei PRSTART<ws>.BEW, wo kalock sie sucht: im Ordner PRSTART aus PARAM.INI, ohne ihn im
            // Arbeitsverzeichnis von kahelp (unter Mono mit "/", denn File.Delete sieht keine Backslash-Pfade)
            string sPRSTART = new clsReadParam(Directory.GetCurrentDirectory() + @"\PARAM.INI").PRSTART;
            if (string.IsNullOrEmpty(sPRSTART)) sPRSTART = sqlHandler.help.WorkingDirectory + @"\";
            Application.Run(new formHauptmaske(sqlHandler, (sPRSTART + "PRSTART" + sWSNR + ".BEW").Replace('\\', Path.DirectorySeparatorChar)));
        }
    }
}
