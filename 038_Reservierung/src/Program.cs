using System;
using System.Data;
using System.IO;
using System.Windows.Forms;

namespace Reservierung
{
    static class Program
    {
        /// <summary>
        /// Start als Reservierung.exe (aus dem Tischplan mit "0" bzw. "1" für Zimmer). Die Hauptmaske der
        /// Reservierung (frmMain) gibt es im Repository nicht; bis dahin zeigt der Start die Reservierungen
        /// des Tages aus der Datenbank der PARAM.INI im Arbeitsverzeichnis.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            TiReservationHandler.frmResInfo frmResInfo = new TiReservationHandler.frmResInfo(0, DateTime.Today);
            try
            {
                readParam.clsReadParam param = new readParam.clsReadParam(Path.Combine(Directory.GetCurrentDirectory(), "PARAM.INI"));
                ReservationHandler resHandler = new ReservationHandler(param.ServerName, param.DatabaseName);
                foreach (DataRow dr in resHandler.GetExistingReservations(DateTime.Today, true).Rows)
                    frmResInfo.SetText("Tisch " + dr["Tisch"] + ": " + dr["Status"] + " Beginn: " + Convert.ToDateTime(dr["Beginn"]).ToShortTimeString() +
                        " Ende: " + Convert.ToDateTime(dr["Ende"]).ToShortTimeString() + " Gast:" + dr["Vorname"] + " " + dr["Name"]);
            }
            catch (Exception ex)
            {
                MessageBox.Show("Fehler beim Aufruf der Reservierung!\n" + ex.Message);
                return;
            }
            Application.Run(frmResInfo);
        }
    }
}
