using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BackEnd.Tests.DorraVo;
using Pervasive.Data.SqlClient;
using StartProgramm;
using static BackEnd.Tests.DorraVo.Maskenbedienung;

namespace BackEnd.Tests.Arbeitsplatz
{
    // Gemeinsames der Tests von KAFAEAPSQL und KAKASQL: ein frischer Speicher mit den Grunddaten des Starts (Firma,
    // Satz der Arbeitsstation), SQL darauf und die Steuerelemente einer Maske.
    internal static class Hilfen
    {
        public static BackOfficeDatenbank Speicher()
        {
            BackOfficeDatenbank db = new BackOfficeDatenbank();
            db.SqlHandler.FormHauptmaske = new Form();
            Grunddaten.Anlegen(db.SqlHandler, db.WSNR);
            return db;
        }

        public static void Sql(BackOfficeDatenbank db, string sql)
        {
            new PsqlCommand(sql, db.SqlHandler.con).ExecuteNonQuery();
        }

        public static object Wert(BackOfficeDatenbank db, string sql)
        {
            return new PsqlCommand(sql, db.SqlHandler.con).ExecuteScalar();
        }

        // Klickt Knopf oder Menüpunkt erst nach dem laufenden Schritt: was er modal öffnet, bedient der nächste
        public static void Klick(Form maske, string name)
        {
            object o = Feld<object>(maske, name);
            maske.BeginInvoke(() => { if (o is ToolStripItem) ((ToolStripItem)o).PerformClick(); else ((Button)o).PerformClick(); });
        }

        // Schritt für eine Maske T, sobald sie im erwarteten Zustand ist (ein Klick per BeginInvoke ist dann ausgeführt)
        public static Maskenbedienung Bei<T>(this Maskenbedienung b, Func<T, bool> wenn, Action<T> aktion) where T : Form
        {
            return b.Bei(f => f is T && wenn((T)f), f => aktion((T)f));
        }

        // Die Maske ist das oberste Fenster (keine Meldung offen, etwa aus ihrem Load)
        public static bool Oben(Form maske)
        {
            return Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible) == maske;
        }

        // Meldung mit diesem Textteil mit dem Knopf dieser Beschriftung schließen
        public static Maskenbedienung Antwort(this Maskenbedienung b, string textteil, string knopf)
        {
            return b.Bei(f => Maskenbedienung.Texte(f).Any(t => t.Contains(textteil)),
                         f => Maskenbedienung.Knoepfe(f).First(k => k.Text.Replace("&", "") == knopf).PerformClick());
        }
    }
}
