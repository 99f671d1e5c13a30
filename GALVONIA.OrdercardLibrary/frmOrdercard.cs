/*
 * Waits for a card on a serial NFC reader and closes with OK once a readable card number arrives.
 * The constructor creates the driver and subscribes to its read event. Each event is moved onto
 * the UI thread and parsed as hexadecimal into OrderCardIDNum. Closing unsubscribes and stops the
 * reader.
 */
using System;
using System.Globalization;
using System.Windows.Forms;
using GALVONIA.OrdercardLibrary;
using GALVONIA.OrdercardLibrary.EventArguments;

namespace Ordercard
{
    /// <summary>
    /// Dialog "Ordercard auflegen": liest eine Ordercard über den NFC-Treiber (OrdercardDriverNFC2)
    /// und endet mit OK, sobald eine Karte gelesen ist; OrderCardIDNum ist dann ihre Nummer.
    /// </summary>
    public partial class frmOrdercard : Form
    {
        private OrdercardDriverNFC2 _ordercardDriver;
        private delegate void KarteGelesenCallback(string kartennummer);

        public long OrderCardIDNum { get; private set; }

        // Die Baudrate gibt der NFC-Treiber selbst vor (115200).
        public frmOrdercard(string com, int baud)
        {
            InitializeComponent();
            // A bare port number such as "3" becomes "COM3", and "COM3" is used as given.
            _ordercardDriver = new OrdercardDriverNFC2(com.StartsWith("COM") ? com : "COM" + com, false);
            _ordercardDriver.OrdercardRead += new OrdercardDriverNFC2.OrdercardReadEvent(_ordercardDriver_OrdercardRead);
        }

        private void _ordercardDriver_OrdercardRead(object sender, OrdercardReadEventArgs e)
        {
            // When the event arrives on another thread, the handling is queued to the UI thread
            // without waiting for it.
            if (InvokeRequired)
                BeginInvoke(new KarteGelesenCallback(KarteGelesen), e.CardNumber);
            else
                KarteGelesen(e.CardNumber);
        }

        private void KarteGelesen(string kartennummer)
        {
            long nummer;
            // For example "1A2B" parses to 6699. Text that is not hexadecimal is ignored, and the
            // dialog keeps waiting for the next card.
            if (!long.TryParse(kartennummer, NumberStyles.HexNumber, CultureInfo.InvariantCulture, out nummer)) return;
            OrderCardIDNum = nummer;
            // Setting DialogResult closes a modal dialog and so leads to FormClosed.
            DialogResult = DialogResult.OK;
        }

        private void btnAbbrechen_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
        }

        private void frmOrdercard_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Unsubscribing first means a read event raised after this point no longer reaches the
            // form.
            _ordercardDriver.OrdercardRead -= new OrdercardDriverNFC2.OrdercardReadEvent(_ordercardDriver_OrdercardRead);
            _ordercardDriver.StopReader();
        }
    }
}
