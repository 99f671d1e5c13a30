using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BackEnd.Tests.DorraVo;
using Pervasive.Data.SqlClient;
using static BackEnd.Tests.DorraVo.Maskenbedienung;

namespace BackEnd.Tests.Auswertungen
{
    // Frische Datenbank mit dem, was die Auswertungen lesen: Firmensatz (Kassendatum 05.01.26),
    // Arbeitsplatz 1, Zahlungsart BA, Bediener 5 Anna (Code 1234) und 6 Bernd; dazu Protokollzeilen
    // (zenlavio), wie die Kasse sie schreibt, mit ihrer Artikelzeile (kaprbosql) oder Zahlung
    // (kaprzlqusql). Der Stimulsoft-Stand-in schreibt seine Ausgaben in den Ordner Ausgabe.
    internal sealed class Protokolldaten : IDisposable
    {
        public readonly BackOfficeDatenbank Db = new BackOfficeDatenbank();
        public readonly string Ausgabe = Path.Combine(Path.GetTempPath(), "Ausgabe_" + Guid.NewGuid().ToString("N"));
        private int iSort;
        private int iPosition;

        public Protokolldaten()
        {
            Environment.SetEnvironmentVariable("STIMULSOFT_AUSGABE", Ausgabe);
            Db.SqlHandler.FormHauptmaske = new Form();
            Sql("INSERT INTO kafasql (fakey, faname, fadatum) VALUES ('FA', 'Gasthof Linde', 260105)");
            Sql("INSERT INTO kafalwsql (falwkey) VALUES ('FALW')");
            Sql("INSERT INTO kafastsql (fastkey, fastmwpr1, fastmwpr2, fastmwpr3, fastmwpr4) VALUES ('FAST', 19, 7, 0, 0)");
            Sql("INSERT INTO kafapsql (fapwsnr, fapbez) VALUES (1, 'Kasse 1')");
            Sql("INSERT INTO kazasql (zakurz, zabez) VALUES ('BA', 'Bar')");
            Sql("INSERT INTO kabdsql (bdsqlkurz, bdsqlname, bdsqlcode) VALUES ('5', 'Anna', '1234')");
            Sql("INSERT INTO kabdsql (bdsqlkurz, bdsqlname, bdsqlcode) VALUES ('6', 'Bernd', '5678')");
        }

        public void Sql(string sql, params object[] werte)
        {
            PsqlCommand cmd = new PsqlCommand(sql, Db.SqlHandler.con);
            foreach (object w in werte) cmd.Parameters.Add(new PsqlParameter { Value = w });
            cmd.ExecuteNonQuery();
        }

        private string Zeile(int datum, int uhrzeit, int bediener, int satzart, int uebung, int loe)
        {
            string guid = Guid.NewGuid().ToString();
            // Position des Tages: steigt mit der Uhrzeit
            iSort = uhrzeit * 100 + ++iPosition;
            Sql("INSERT INTO zenlavio (prdatum, prsort, prloedatum, prloeke, prloerenr, prloearnr, prart, prdatum2, prsort2, prguid, prsatzart, pruhrz, " +
                "prpassw, prloe, prwsnr, prlfnr, prke, prke2, pruebung, prtinr, prganr, prrenr, przinr, prart3, prdatum3vorbon, prsort3) " +
                "VALUES (?, ?, 0, '', 0, 0, 1, ?, ?, ?, ?, ?, 1, ?, 1, ?, ?, ?, ?, 12, '', 0, 0, 1, ?, ?)",
                datum, iSort, datum, iSort, guid, satzart, uhrzeit, loe, iSort, bediener.ToString(), bediener.ToString(), uebung, datum, iSort);
            return guid;
        }

        // Artikelbuchung (Satzart 1) mit Menge und Einzelpreis; ohne Bon-Nr. ein eigener Bon
        public void Buchung(int datum, int uhrzeit, int bediener, int artnr, string bez, decimal menge, decimal preis, int uebung = 0, int loe = 0, int bon = 0)
        {
            string guid = Zeile(datum, uhrzeit, bediener, 1, uebung, loe);
            Sql("INSERT INTO kaprbosql (prboguid, prbobonr, prboarnr, prbobez, prbomenge, prbopreis, prbopraend) VALUES (?, ?, ?, ?, ?, ?, '')",
                guid, bon > 0 ? bon : iSort, artnr, bez, menge, preis);
        }

        // Zahlung (Satzart 2) oder Isteingabe (Satzart 5, Anzahl 0 = Summenzeile)
        public void Zahlung(int datum, int uhrzeit, int bediener, string art, decimal betrag, int satzart = 2, int anzahl = 0)
        {
            string guid = Zeile(datum, uhrzeit, bediener, satzart, 0, 0);
            Sql("INSERT INTO kaprzlqusql (przlquguid, przlquzeilennr, przlqubetr, przlquart, przlqufw, przlquisteingabeanz) VALUES (?, 1, ?, ?, 'EUR', ?)",
                guid, betrag, art, anzahl);
        }

        // Texte aller Ausgaben (Druck/Vorschau), älteste zuerst
        public string[] Ausgaben()
        {
            if (!Directory.Exists(Ausgabe)) return new string[0];
            return Directory.GetFiles(Ausgabe).OrderBy(f => File.GetLastWriteTime(f)).ThenBy(f => f).Select(File.ReadAllText).ToArray();
        }

        // Zeilen der Tabelle [name] einer Ausgabe, die Zellen getrimmt und mit | verbunden
        public static string[] Tabelle(string ausgabe, string name)
        {
            return ausgabe.Split(new[] { Environment.NewLine }, StringSplitOptions.None).SkipWhile(z => z != "[" + name + "]").Skip(2)
                .TakeWhile(z => z.Contains("|")).Select(z => string.Join("|", z.Split('|').Select(t => t.Trim()))).ToArray();
        }

        // Knopf erst nach dem Schritt klicken, damit ein Dialog, den er öffnet, bedient werden kann
        public static void Klick(Form f, string knopf)
        {
            f.BeginInvoke(() => Feld<Button>(f, knopf).PerformClick());
        }

        public void Dispose()
        {
            Environment.SetEnvironmentVariable("STIMULSOFT_AUSGABE", null);
            Db.Dispose();
            try { Directory.Delete(Ausgabe, true); } catch (IOException) { }
        }
    }
}
