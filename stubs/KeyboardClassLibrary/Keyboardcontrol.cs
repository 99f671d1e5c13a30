// Stand-in für KeyboardClassLibrary.Keyboardcontrol, die Bildschirmtastatur der Tischnamen-Eingabe
// (frmName von ObraNix): eine Taste je Zeichen; ein Druck meldet über UserKeyPressed den Text,
// den SendKeys an das Eingabefeld schickt ("{BACKSPACE}", "{ENTER}" für die Sondertasten).
using System;
using System.Drawing;
using System.Windows.Forms;

namespace KeyboardClassLibrary
{
    /// <summary>Tastenbelegung der Tastatur.</summary>
    public enum BoW
    {
        Alphabet
    }

    public class KeyboardEventArgs : EventArgs
    {
        readonly string _taste;

        public KeyboardEventArgs(string taste)
        {
            _taste = taste;
        }

        /// <summary>Die gedrückte Taste in der Schreibweise von SendKeys.</summary>
        public string KeyboardKeyPressed
        {
            get { return _taste; }
        }
    }

    public delegate void KeyboardDelegate(object sender, KeyboardEventArgs e);

    public class Keyboardcontrol : UserControl
    {
        static readonly string[] reihen = { "1234567890ß", "QWERTZUIOPÜ", "ASDFGHJKLÖÄ", "YXCVBNM,.-" };
        readonly TableLayoutPanel _tasten = new TableLayoutPanel();
        BoW _typ = BoW.Alphabet;

        public event KeyboardDelegate UserKeyPressed;

        public Keyboardcontrol()
        {
            _tasten.Dock = DockStyle.Fill;
            _tasten.ColumnCount = 12;
            _tasten.RowCount = reihen.Length + 1;
            for (int i = 0; i < _tasten.ColumnCount; i++) _tasten.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100f / _tasten.ColumnCount));
            for (int i = 0; i < _tasten.RowCount; i++) _tasten.RowStyles.Add(new RowStyle(SizeType.Percent, 100f / _tasten.RowCount));
            for (int r = 0; r < reihen.Length; r++)
                for (int s = 0; s < reihen[r].Length; s++)
                    Taste(reihen[r][s].ToString(), Sendetext(reihen[r][s]), s, r, 1);
            Taste("←", "{BACKSPACE}", 11, 0, 1);
            Taste("Leer", " ", 2, reihen.Length, 7);
            Taste("Enter", "{ENTER}", 9, reihen.Length, 3);
            Controls.Add(_tasten);
        }

        public BoW KeyboardType
        {
            get { return _typ; }
            set { _typ = value; }
        }

        static string Sendetext(char c)
        {
            // Zeichen mit Sonderbedeutung für SendKeys in geschweiften Klammern
            return "+^%~(){}[]".IndexOf(c) >= 0 ? "{" + c + "}" : c.ToString();
        }

        void Taste(string aufschrift, string text, int spalte, int reihe, int breite)
        {
            Button b = new Button();
            b.Text = aufschrift;
            b.Dock = DockStyle.Fill;
            b.Font = new Font("Microsoft Sans Serif", 14f, FontStyle.Bold);
            b.TabStop = false;
            b.Click += delegate
            {
                KeyboardDelegate h = UserKeyPressed;
                if (h != null) h(this, new KeyboardEventArgs(text));
            };
            _tasten.Controls.Add(b, spalte, reihe);
            _tasten.SetColumnSpan(b, breite);
        }
    }
}
