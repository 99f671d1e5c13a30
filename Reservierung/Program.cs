using System;
using System.Drawing;
using System.Windows.Forms;
using DorraVo;

namespace Reservierung
{
    static class Program
    {
        /// <summary>
        /// Start als Reservierung.exe (aus dem Tischplan mit "0" bzw. "1 " für Zimmer): öffnet die Datenbank
        /// der PARAM.INI im Arbeitsverzeichnis über den clsSqlHandler des Back office und zeigt frmMain.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            clsSqlHandler sqlHandler = new clsSqlHandler("001", 1);
            if (sqlHandler.ErrorNumber == 0)
                sqlHandler.OpenDatabase(1);
            if (sqlHandler.ErrorNumber != 0)
            {
                MessageBox.Show("Fehler beim Aufruf der Reservierung! (Datenbank, Fehler " + sqlHandler.ErrorNumber + ")");
                return;
            }
            Application.Run(new frmMain(false, sqlHandler.con, sqlHandler, Point.Empty, Size.Empty, 0, args.Length > 0 && args[0].Trim() == "1", null));
            sqlHandler.CloseDB_Connection();
        }
    }
}
