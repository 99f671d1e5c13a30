/*
 * Drives XTextBox.XTextBox through a subclass that calls the protected OnKeyPress, counting a key
 * as accepted when no handler set Handled. Each box is created under de-DE, so "," is the decimal
 * separator and "." the group separator in the expected texts. The tests cover the character
 * filter per InsertMode, digit limits, the minus sign, typing the decimal separator into an empty
 * box, overwriting a selected digit, and FormateXTextBox.
 */
using System.Globalization;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace BackEnd.Tests.Foundation
{
    // Eingabefilter und Formatierung des XTextBox nach InsertMode.
    public class XTextBoxTests
    {
        // Reicht einen Tastendruck an die Ereignisse des Steuerelements weiter.
        private class Eingabe : XTextBox.XTextBox
        {
            /// <summary>
            /// Returns false both when a key is rejected and when the control handles the key by
            /// changing Text itself, as it does for "," and "-" below.
            /// </summary>
            public bool Tippe(char c)
            {
                var e = new KeyPressEventArgs(c);
                OnKeyPress(e);
                return !e.Handled;
            }
        }

        private static Eingabe Neu(XTextBox.XTextBox.enumInsertMode modus)
        {
            // Sets the culture for the whole test thread before the control is built and does not
            // restore it.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            return new Eingabe { InsertMode = modus };
        }

        [Fact]
        public void Filtert_Zeichen_nach_Modus()
        {
            var buchstaben = Neu(XTextBox.XTextBox.enumInsertMode.Alphabets);
            Assert.True(buchstaben.Tippe('a'));
            // In Alphabets mode digits are rejected, and so is the space until AcceptSpaces is
            // set.
            Assert.False(buchstaben.Tippe('1'));
            Assert.False(buchstaben.Tippe(' '));
            buchstaben.AcceptSpaces = true;
            Assert.True(buchstaben.Tippe(' '));

            var gemischt = Neu(XTextBox.XTextBox.enumInsertMode.Alphanumeric);
            Assert.True(gemischt.Tippe('7'));
            Assert.False(gemischt.Tippe('#'));
            // ErlaubteSonderzeichen lets Alphanumeric accept extra characters, one entry per
            // character.
            gemischt.ErlaubteSonderzeichen.Add('#');
            Assert.True(gemischt.Tippe('#'));

            var zahl = Neu(XTextBox.XTextBox.enumInsertMode.Numeric);
            zahl.DigitsPredecimal = 3;
            Assert.False(zahl.Tippe('a'));
            Assert.True(zahl.Tippe('5'));
        }

        [Fact]
        public void Numerisch_begrenzt_Stellen_und_Vorzeichen()
        {
            var zahl = Neu(XTextBox.XTextBox.enumInsertMode.Numeric);
            zahl.DigitsPredecimal = 3;
            zahl.DigitsDecimal = 2;

            zahl.Text = "123";
            zahl.SelectionStart = 3;
            // "123" already fills the three predecimal digits, so a fourth digit at the end is
            // rejected.
            Assert.False(zahl.Tippe('4'));

            // Dezimaltrennzeichen im leeren Feld wird zu "0,".
            zahl.Text = "";
            // The control handles "," in an empty box itself and writes "0,", which is why Tippe
            // returns false and Text is checked.
            Assert.False(zahl.Tippe(','));
            Assert.Equal("0,", zahl.Text);

            // Minus nur, wenn erlaubt.
            zahl.Text = "12";
            zahl.SelectionStart = 2;
            // Without AcceptMinus the minus is dropped; with it, "-" goes in front of "12" even
            // though the cursor is at the end.
            zahl.Tippe('-');
            Assert.Equal("12", zahl.Text);
            zahl.AcceptMinus = true;
            zahl.Tippe('-');
            Assert.Equal("-12", zahl.Text);
        }

        [Fact]
        public void Markierte_Ziffer_wird_nur_an_ihrer_Stelle_ueberschrieben()
        {
            var zahl = Neu(XTextBox.XTextBox.enumInsertMode.Numeric);
            zahl.DigitsPredecimal = 3;
            zahl.Text = "121";
            zahl.SelectionStart = 2;
            zahl.SelectionLength = 1;
            // Replacing the selected last "1" keeps the length at 3, so the digit is allowed
            // although the box is full; the result is "125".
            Assert.False(zahl.Tippe('5'));
            Assert.Equal("125", zahl.Text);
        }

        [Fact]
        public void Formatiert_numerischen_Wert()
        {
            var zahl = Neu(XTextBox.XTextBox.enumInsertMode.Numeric);
            zahl.DigitsPredecimal = 5;
            zahl.DigitsDecimal = 2;
            zahl.Text = "1234,5";
            zahl.FormateXTextBox();
            // With 2 decimals, "1234,5" gets a group separator and is padded to "1.234,50".
            Assert.Equal("1.234,50", zahl.Text);

            // Nachkommastellen werden abgeschnitten, nicht gerundet; Null wird unterdrückt.
            zahl.Text = "1,239";
            zahl.FormateXTextBox();
            // "1,239" keeps only 2 decimals, giving "1,23" rather than the rounded "1,24".
            Assert.Equal("1,23", zahl.Text);
            zahl.Suppress_0_Values = true;
            zahl.Text = "0,00";
            zahl.FormateXTextBox();
            // With Suppress_0_Values, a value of zero formats to an empty box.
            Assert.Equal("", zahl.Text);
        }

        [Fact]
        public void Modi_der_Masken_erfassen_Zahlen_oder_Text()
        {
            // FIX, Overwrite, Decimal und ZahlEinfügen: ganze Zahlen wie Numeric.
            foreach (var modus in new[] { XTextBox.XTextBox.enumInsertMode.FIX, XTextBox.XTextBox.enumInsertMode.Overwrite,
                XTextBox.XTextBox.enumInsertMode.Decimal, XTextBox.XTextBox.enumInsertMode.ZahlEinfügen })
            {
                var zahl = Neu(modus);
                zahl.DigitsPredecimal = 3;
                // All four modes right-align the text, take digits, and reject letters and the
                // decimal separator.
                Assert.Equal(HorizontalAlignment.Right, zahl.TextAlign);
                Assert.True(zahl.Tippe('7'));
                Assert.False(zahl.Tippe('a'));
                Assert.False(zahl.Tippe(','));
            }

            // PreInsert (Postleitzahl): Text, keine Zahlformatierung.
            var plz = Neu(XTextBox.XTextBox.enumInsertMode.PreInsert);
            Assert.True(plz.Tippe('A'));
            Assert.False(plz.Tippe('#'));
            plz.Text = "12345";
            plz.FormateXTextBox();
            // PreInsert accepts letters and leaves "12345" without group separators.
            Assert.Equal("12345", plz.Text);
        }
    }
}
