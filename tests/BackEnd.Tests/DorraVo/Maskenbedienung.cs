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
    // dann an seinen Prüfungen statt zu hängen, auch wenn danach noch Fenster aufgehen).
    public sealed class Maskenbedienung : IDisposable
    {
        private readonly Queue<KeyValuePair<Func<Form, bool>, Action<Form>>> _schritte = new Queue<KeyValuePair<Func<Form, bool>, Action<Form>>>();
        private readonly Timer _timer = new Timer { Interval = 50 };
        private DateTime _seit = DateTime.Now;
        private bool _wartend;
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
            // Nach der Notbremse wird jedes Fenster geschlossen, das noch aufgeht.
            if (Notbremse)
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToList()) f.Close();
                return;
            }
            if (_wartend) return;
            if (_schritte.Count == 0)
            {
                // Alle Schritte gelaufen, aber 20 s später steht noch ein Fenster offen: Notbremse.
                if (DateTime.Now - _seit > TimeSpan.FromSeconds(20) && Application.OpenForms.Cast<Form>().Any(f => f.Visible))
                    Notbremse = true;
                return;
            }
            Form offen = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && _schritte.Peek().Key(f));
            if (offen != null)
            {
                // Der Schritt läuft nach dem Tick (unter Mono tickt der Timer nicht, solange sein Tick
                // läuft): öffnet er einen modalen Dialog, bedienen ihn die nächsten Schritte.
                Action<Form> aktion = _schritte.Dequeue().Value;
                _wartend = true;
                offen.BeginInvoke(new Action(() => { _wartend = false; _seit = DateTime.Now; aktion(offen); _seit = DateTime.Now; }));
            }
            else if (DateTime.Now - _seit > TimeSpan.FromSeconds(20))
            {
                Notbremse = true;
                _schritte.Clear();
            }
        }

        // Feld einer Maske (privat, im Designer angelegt), auch aus einer Basisklasse
        public static T Feld<T>(object o, string name)
        {
            for (Type t = o.GetType(); t != null; t = t.BaseType)
            {
                FieldInfo fi = t.GetField(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static);
                if (fi != null) return (T)fi.GetValue(o);
            }
            throw new MissingFieldException(o.GetType().Name, name);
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
