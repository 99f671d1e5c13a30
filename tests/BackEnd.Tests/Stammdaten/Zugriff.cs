using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BackEnd.Tests.DorraVo;
using Pervasive.Data.SqlClient;

namespace BackEnd.Tests.Stammdaten
{
    // Felder der Masken (privat, im Designer angelegt), ihre Knöpfe und SQL auf der Testdatenbank.
    internal static class Zugriff
    {
        public static T Feld<T>(object o, string name)
        {
            for (Type t = o.GetType(); t != null; t = t.BaseType)
            {
                FieldInfo fi = t.GetField(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static);
                if (fi != null) return (T)fi.GetValue(o);
            }
            throw new MissingFieldException(o.GetType().Name, name);
        }

        // Klick nach dem Schritt: ein Dialog, den der Knopf öffnet, wird dann vom nächsten Schritt bedient.
        public static void Klick(Form f, string knopf)
        {
            Button b = Feld<Button>(f, knopf);
            f.BeginInvoke((Action)b.PerformClick);
        }

        // Schritt für T, wenn T das oberste Fenster ist (kein Dialog und keine Meldung über ihm offen)
        public static Maskenbedienung Oben<T>(this Maskenbedienung bedienung, Action<T> aktion) where T : Form
        {
            return bedienung.Bei(f => f is T && f == Application.OpenForms.Cast<Form>().LastOrDefault(x => x.Visible && !x.GetType().Name.StartsWith("formSplash")), f => aktion((T)f));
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
            f.BeginInvoke((Action)m.PerformClick);
        }

        public static System.Threading.Timer Diagnose(string datei)
        {
            return new System.Threading.Timer(_ => { string s = ""; foreach (Form o in new System.Collections.ArrayList(Application.OpenForms)) { try { s += o.GetType().Name + " vis=" + o.Visible + ": " + string.Join(" | ", Maskenbedienung.Texte(o).Where(t => t != "")) + "\n"; } catch (Exception e) { s += e.Message; } } System.IO.File.WriteAllText(datei, s); }, null, 12000, 100000);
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
