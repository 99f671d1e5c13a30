using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace BackEnd.Tests.DorraVo
{
    // Bedient Masken, die clsSqlHandler.Show* modal öffnet: vor dem Show*-Aufruf werden Schritte
    // angemeldet; jeder läuft auf dem UI-Thread, sobald ein sichtbares Fenster offen ist, das zu ihm
    // passt (eine Maske, ein Unterdialog oder eine Meldung), und zwar in der angemeldeten Reihenfolge.
    // Bleibt ein Schritt länger als 20 s offen, schließt die Notbremse alle Fenster (der Test scheitert
    // dann an seinen Prüfungen statt zu hängen).
    public sealed class Maskenbedienung : IDisposable
    {
        private readonly Queue<KeyValuePair<Func<Form, bool>, Action<Form>>> _schritte = new Queue<KeyValuePair<Func<Form, bool>, Action<Form>>>();
        private readonly Timer _timer = new Timer { Interval = 50 };
        private DateTime _seit = DateTime.Now;
        public bool Notbremse { get; private set; }

        public Maskenbedienung()
        {
            _timer.Tick += Tick;
            _timer.Start();
        }

        public Maskenbedienung Bei<T>(Action<T> aktion) where T : Form
        {
            return Bei(f => f is T, f => aktion((T)f));
        }

        public Maskenbedienung Bei(Func<Form, bool> passt, Action<Form> aktion)
        {
            _schritte.Enqueue(new KeyValuePair<Func<Form, bool>, Action<Form>>(passt, aktion));
            return this;
        }

        // Meldung (MessageBox, kalog-Meldung) mit diesem Textteil: mit dem ersten Knopf bestätigen.
        public Maskenbedienung Meldung(string textteil)
        {
            return Bei(f => Texte(f).Any(t => t.Contains(textteil)), f => { Knoepfe(f).First().PerformClick(); });
        }

        private void Tick(object sender, EventArgs e)
        {
            // nach der Notbremse bleibt kein Fenster offen (auch keins, das ein Schließen erst öffnet)
            if (Notbremse) { foreach (Form f in Application.OpenForms.Cast<Form>().ToList()) f.Close(); return; }
            if (_schritte.Count == 0) return;
            Form offen = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && _schritte.Peek().Key(f));
            if (offen != null)
            {
                _timer.Stop();
                _schritte.Dequeue().Value(offen);
                _seit = DateTime.Now;
                _timer.Start();
            }
            else if (DateTime.Now - _seit > TimeSpan.FromSeconds(20))
            {
                Notbremse = true;
                _schritte.Clear();
                foreach (Form f in Application.OpenForms.Cast<Form>().ToList()) f.Close();
            }
        }

        public static IEnumerable<string> Texte(Control c)
        {
            yield return c.Text;
            // Mono zeichnet den Text einer MessageBox selbst (Feld msgbox_text), ohne Label
            FieldInfo meldung = c.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
            if (meldung != null) yield return (string)meldung.GetValue(c);
            foreach (Control k in c.Controls)
                foreach (string t in Texte(k)) yield return t;
        }

        public static IEnumerable<Button> Knoepfe(Control c)
        {
            foreach (Control k in c.Controls)
            {
                if (k is Button) yield return (Button)k;
                foreach (Button b in Knoepfe(k)) yield return b;
            }
        }

        public void Dispose()
        {
            _timer.Stop();
            _timer.Dispose();
        }
    }
}
