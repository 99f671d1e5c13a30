using System.Globalization;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace BackEnd.Tests.SharedHelpers
{
    // Die Eingabemodi, die die Masken setzen (FIX, Overwrite, Decimal, ZahlEinfügen, PreInsert).
    public class XTextBoxModusTests
    {
        private class Eingabe : XTextBox.XTextBox
        {
            public bool Tippe(char c)
            {
                var e = new KeyPressEventArgs(c);
                OnKeyPress(e);
                return !e.Handled;
            }
        }

        private static Eingabe Neu(XTextBox.XTextBox.enumInsertMode modus)
        {
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            return new Eingabe { InsertMode = modus };
        }

        [Fact]
        public void Zahlenmodi_nehmen_nur_Ziffern_bis_zur_Stellenzahl()
        {
            // Tischbreite beim Anlegen (039): drei Stellen, keine Nachkommastellen
            var breite = Neu(XTextBox.XTextBox.enumInsertMode.Decimal);
            breite.DigitsPredecimal = 3;
            Assert.Equal(HorizontalAlignment.Right, breite.TextAlign);
            Assert.True(breite.Tippe('7'));
            Assert.False(breite.Tippe('a'));
            Assert.False(breite.Tippe(','));
            breite.Text = "120";
            breite.SelectionStart = 3;
            Assert.False(breite.Tippe('5'));

            // Raumposition (039): zwei Stellen; markierte Ziffern werden überschrieben
            var position = Neu(XTextBox.XTextBox.enumInsertMode.ZahlEinfügen);
            position.DigitsPredecimal = 2;
            position.Text = "12";
            position.SelectionStart = 0;
            position.SelectionLength = 2;
            position.Tippe('9');
            Assert.Equal("9", position.Text);

            // Winkel (039): Minus nur, wo erlaubt
            var winkel = Neu(XTextBox.XTextBox.enumInsertMode.Overwrite);
            winkel.DigitsPredecimal = 3;
            winkel.Text = "45";
            winkel.SelectionStart = 2;
            winkel.Tippe('-');
            Assert.Equal("45", winkel.Text);
            winkel.AcceptMinus = true;
            winkel.Tippe('-');
            Assert.Equal("-45", winkel.Text);

            // Chipnummer (012): beim Formatieren mit Tausenderpunkt, den die Maske vor int.Parse entfernt
            var chip = Neu(XTextBox.XTextBox.enumInsertMode.FIX);
            chip.DigitsPredecimal = 9;
            chip.Text = "123456789";
            chip.FormateXTextBox();
            Assert.Equal("123.456.789", chip.Text);
        }

        [Fact]
        public void PreInsert_nimmt_Postleitzahl_als_Text()
        {
            var plz = Neu(XTextBox.XTextBox.enumInsertMode.PreInsert);
            plz.DigitsPredecimal = 1;
            plz.Text = "1010";
            plz.SelectionStart = 4;
            Assert.True(plz.Tippe('5'));
            Assert.True(plz.Tippe('A'));
            Assert.False(plz.Tippe('#'));
            Assert.False(plz.Tippe(' '));

            // keine Zahlformatierung
            plz.Text = "12345";
            plz.FormateXTextBox();
            Assert.Equal("12345", plz.Text);
        }
    }
}
