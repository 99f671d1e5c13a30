using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BackEnd.Tests.DorraVo;
using Pervasive.Data.SqlClient;
using static BackEnd.Tests.DorraVo.Maskenbedienung;

namespace BackEnd.Tests.Stammdaten
{
    // Felder der Masken (privat, im Designer angelegt), ihre Knöpfe und SQL auf der Testdatenbank.
    internal static class Zugriff
    {
        // Masken, in denen gerade ein Klick läuft (je Maske die Zahl der laufenden Klicks)
        private static readonly Dictionary<Form, int> klicks = new Dictionary<Form, int>();

        // Klick nach dem Schritt: ein Dialog, den der Knopf öffnet, wird dann vom nächsten Schritt
        // bedient; die Maske selbst erst wieder, wenn ihr Klick fertig ist (Application.DoEvents
        // im Klick ließe sonst den nächsten Schritt mitten hinein).
        public static void Klick(Form f, string knopf)
        {
            Button b = Feld<Button>(f, knopf);
            f.BeginInvoke(() => Laufen(f, b.PerformClick));
        }

        private static void Laufen(Form f, Action aktion)
        {
            int n;
            klicks[f] = klicks.TryGetValue(f, out n) ? n + 1 : 1;
            try { aktion(); }
            finally { klicks[f]--; }
        }

        private static bool Laeuft(Form f)
        {
            int n;
            return klicks.TryGetValue(f, out n) && n > 0;
        }

        // Schritt für T, wenn T das oberste Fenster ist (kein Dialog und keine Meldung über ihm offen)
        // und in T kein Klick mehr läuft.
        // Nicht mitgezählt: der Splash-Schirm und die Hauptmaske (im Test eine schlichte Form), die
        // clsSqlHandler beim Schließen jeder seiner Masken wieder zeigt, auch der Chipliste aus den Gästedetails.
        public static Maskenbedienung Oben<T>(this Maskenbedienung bedienung, Action<T> aktion) where T : Form
        {
            return bedienung.Bei(f => f is T && !Laeuft(f) && f == Application.OpenForms.Cast<Form>().LastOrDefault(x => x.Visible && x.GetType() != typeof(Form) && !x.GetType().Name.StartsWith("formSplash")), f => aktion((T)f));
        }

        // Meldung mit diesem Textteil mit dem Knopf beantworten, der dieses Ergebnis gibt (z. B. Abbrechen;
        // Monos MessageBox setzt es erst beim Klick, ihre Knöpfe tragen den Namen des Ergebnisses)
        public static Maskenbedienung Antwort(this Maskenbedienung bedienung, string textteil, DialogResult ergebnis)
        {
            return bedienung.Bei(f => Maskenbedienung.Texte(f).Any(t => t.Contains(textteil)),
                f => Maskenbedienung.Knoepfe(f).First(b => b.DialogResult == ergebnis || b.Text.Replace("&", "") == ergebnis.ToString()).PerformClick());
        }

        // Menüpunkt der Maske wählen (nach dem Schritt, wie Klick)
        public static void Menue(Form f, string punkt)
        {
            ToolStripMenuItem m = Feld<ToolStripMenuItem>(f, punkt);
            f.BeginInvoke(() => Laufen(f, m.PerformClick));
        }

        public static object Wert(PsqlConnection con, string sql, params object[] werte)
        {
            using (PsqlCommand cmd = new PsqlCommand(sql, con))
            {
                foreach (object w in werte) cmd.Parameters.Add(new PsqlParameter("p", w));
                object o = cmd.ExecuteScalar();
                return o == DBNull.Value ? null : o;
            }
        }

        public static int Ausfuehren(PsqlConnection con, string sql, params object[] werte)
        {
            using (PsqlCommand cmd = new PsqlCommand(sql, con))
            {
                foreach (object w in werte) cmd.Parameters.Add(new PsqlParameter("p", w));
                return cmd.ExecuteNonQuery();
            }
        }
    }
}
