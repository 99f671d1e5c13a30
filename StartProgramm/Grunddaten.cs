using System;
using DorraVo;
using Pervasive.Data.SqlClient;

namespace StartProgramm
{
    /// <summary>
    /// Grunddaten einer neuen Datenbank: CREATE TABLE legt keine Sätze an, kahelp und die Masken lesen
    /// aber bei jedem Aufruf die Einstellungssätze Firma (FA), Laufwerke (FALW), Belegnummern (FANR),
    /// Steuer (FAST), Währungen (FAWAE) und den Satz der Arbeitsstation. Fehlt einer, wird er mit
    /// leeren Werten angelegt, die Firma mit dem heutigen Kassendatum. Die Staaten (kagasqlstaaten),
    /// die Gästekartei und Orte anbieten und ohne die kein Gast gespeichert wird, füllt keine Maske:
    /// fehlt A oder D, wird er angelegt.
    /// </summary>
    public static class Grunddaten
    {
        public static void Anlegen(clsSqlHandler SqlHandler, string WSNR)
        {
            SatzAnlegen(SqlHandler.con, "kafasql", "fakey, fadatum", "FA", int.Parse(DateTime.Today.ToString("yyMMdd")));
            SatzAnlegen(SqlHandler.con, "kafalwsql", "falwkey", "FALW");
            SatzAnlegen(SqlHandler.con, "kafanrsql", "fanrkey", "FANR");
            SatzAnlegen(SqlHandler.con, "kafastsql", "fastkey", "FAST");
            SatzAnlegen(SqlHandler.con, "kafawaesql", "fawaekey", "FAWAE");
            SatzAnlegen(SqlHandler.con, SqlHandler.help.DB_NameEX_FAP + "kafapsql", "fapwsnr", int.Parse(WSNR));
            SatzAnlegen(SqlHandler.con, "kagasqlstaaten", "staatid, staat", "A", "Österreich");
            SatzAnlegen(SqlHandler.con, "kagasqlstaaten", "staatid, staat", "D", "Deutschland");
        }

        // Spalten: der Schlüssel zuerst; Werte in derselben Reihenfolge
        private static void SatzAnlegen(PsqlConnection con, string Tabelle, string Spalten, params object[] Werte)
        {
            string sSchluessel = Spalten.Split(',')[0];
            PsqlCommand cmd = new PsqlCommand("SELECT COUNT(*) FROM " + Tabelle + " WHERE " + sSchluessel + " = ?", con);
            cmd.Parameters.Add(new PsqlParameter(sSchluessel, Werte[0]));
            if (Convert.ToInt32(cmd.ExecuteScalar()) > 0)
                return;

            cmd.CommandText = "INSERT INTO " + Tabelle + " (" + Spalten + ") VALUES (?" + (Werte.Length > 1 ? ", ?" : string.Empty) + ")";
            cmd.Parameters.Clear();
            foreach (object oWert in Werte)
                cmd.Parameters.Add(new PsqlParameter(string.Empty, oWert));
            cmd.ExecuteNonQuery();
        }
    }
}
