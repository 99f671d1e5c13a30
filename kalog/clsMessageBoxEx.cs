/*
 * Shows a message box that closes itself after Timeout milliseconds, or the normal MessageBox when
 * Timeout is 0. Antworten turns the button set into an ordered list of results. The dialog is
 * built from that list, with Beschriftung giving each button its German label and Symbol giving
 * the system icon. A timer started when the form is shown sets the result of the default button,
 * which ends ShowDialog.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace kalog
{
    /// <summary>
    /// Meldungsfenster wie MessageBox.Show, das sich nach Timeout Millisekunden selbst schließt und
    /// dann die Antwort der Vorgabe-Schaltfläche liefert (damit eine unbediente Kasse nicht stehen
    /// bleibt). Ein Timeout von 0 zeigt die gewöhnliche MessageBox.
    /// </summary>
    public static class clsMessageBoxEx
    {
        /// <summary>
        /// The short overload uses no icon and the first button as the default.
        /// </summary>
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, uint Timeout)
        {
            return Show(text, caption, buttons, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, Timeout);
        }

        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon, MessageBoxDefaultButton defaultButton, uint Timeout)
        {
            if (Timeout == 0)
                return MessageBox.Show(text, caption, buttons, icon, defaultButton);

            DialogResult[] antworten = Antworten(buttons);
            // Maps the default button to an index into antworten and falls back to 0 if that
            // button does not exist. For example, YesNo with Button3 gives index 2, which is not
            // below the length 2, so the default becomes 0 (Yes).
            int iVorgabe = defaultButton == MessageBoxDefaultButton.Button3 ? 2 : defaultButton == MessageBoxDefaultButton.Button2 ? 1 : 0;
            if (iVorgabe >= antworten.Length)
                iVorgabe = 0;

            // Both using blocks dispose the form and the timer once ShowDialog has returned,
            // whether a button was pressed or the time ran out.
            using (Form form = new Form())
            using (Timer timer = new Timer())
            {
                form.Text = caption;
                form.FormBorderStyle = FormBorderStyle.FixedDialog;
                form.StartPosition = FormStartPosition.CenterScreen;
                form.MinimizeBox = false;
                form.MaximizeBox = false;
                form.ShowInTaskbar = false;
                form.TopMost = true;
                form.AutoSize = true;
                form.AutoSizeMode = AutoSizeMode.GrowAndShrink;

                // Grid of 2 columns and 2 rows: the icon goes in cell (0,0), the text in (1,0),
                // and the button bar fills row 1 across both columns.
                TableLayoutPanel tabelle = new TableLayoutPanel { AutoSize = true, ColumnCount = 2, RowCount = 2, Padding = new Padding(10) };
                Icon symbol = Symbol(icon);
                // Symbol returns null for None and for icons it does not map, so no PictureBox is
                // added and column 0 stays empty.
                if (symbol != null)
                    tabelle.Controls.Add(new PictureBox { Image = symbol.ToBitmap(), Size = symbol.Size, Margin = new Padding(3, 3, 12, 3) }, 0, 0);
                // A MaximumSize of 600 by 0 makes long text wrap at 600 pixels with no height
                // limit.
                tabelle.Controls.Add(new Label { Text = text, AutoSize = true, MaximumSize = new Size(600, 0), Margin = new Padding(3, 6, 3, 12) }, 1, 0);

                FlowLayoutPanel leiste = new FlowLayoutPanel { AutoSize = true, FlowDirection = FlowDirection.LeftToRight, Anchor = AnchorStyles.Right };
                foreach (DialogResult antwort in antworten)
                {
                    // Setting Button.DialogResult means a click closes the modal form with that
                    // result.
                    Button btn = new Button { Text = Beschriftung(antwort), DialogResult = antwort };
                    leiste.Controls.Add(btn);
                    // Esc triggers Cancel when the set has it, otherwise No. For example, YesNo
                    // gets No on Esc, while OK and AbortRetryIgnore get no CancelButton.
                    if (antwort == DialogResult.Cancel || (antwort == DialogResult.No && Array.IndexOf(antworten, DialogResult.Cancel) < 0))
                        form.CancelButton = btn;
                }
                // Buttons are added in the same order as antworten, so iVorgabe picks the matching
                // button.
                Button vorgabe = (Button)leiste.Controls[iVorgabe];
                form.AcceptButton = vorgabe;
                // The countdown only starts once the form is visible, so the time spent building
                // it does not count.
                form.Shown += (s, e) => { vorgabe.Focus(); timer.Start(); };
                tabelle.Controls.Add(leiste, 0, 1);
                tabelle.SetColumnSpan(leiste, 2);
                form.Controls.Add(tabelle);

                // Nach Ablauf der Zeit wird die Vorgabe-Schaltfläche als Antwort gesetzt, das schließt den Dialog.
                timer.Interval = (int)Math.Min(Timeout, int.MaxValue);
                // Stopping first keeps the tick from firing again. Setting DialogResult on the
                // modal form closes it, and ShowDialog returns that value.
                timer.Tick += (s, e) => { timer.Stop(); form.DialogResult = antworten[iVorgabe]; };

                return form.ShowDialog();
            }
        }

        /// <summary>
        /// The order matches the left-to-right button order of the standard MessageBox, and index 0
        /// is the default fallback.
        /// </summary>
        private static DialogResult[] Antworten(MessageBoxButtons buttons)
        {
            switch (buttons)
            {
                case MessageBoxButtons.OKCancel: return new[] { DialogResult.OK, DialogResult.Cancel };
                case MessageBoxButtons.AbortRetryIgnore: return new[] { DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore };
                case MessageBoxButtons.YesNoCancel: return new[] { DialogResult.Yes, DialogResult.No, DialogResult.Cancel };
                case MessageBoxButtons.YesNo: return new[] { DialogResult.Yes, DialogResult.No };
                case MessageBoxButtons.RetryCancel: return new[] { DialogResult.Retry, DialogResult.Cancel };
                // OK and any other value give a single OK button.
                default: return new[] { DialogResult.OK };
            }
        }

        private static string Beschriftung(DialogResult antwort)
        {
            switch (antwort)
            {
                case DialogResult.Cancel: return "Abbrechen";
                // Abort and Cancel share the label "Abbrechen".
                case DialogResult.Abort: return "Abbrechen";
                case DialogResult.Retry: return "Wiederholen";
                case DialogResult.Ignore: return "Ignorieren";
                case DialogResult.Yes: return "Ja";
                case DialogResult.No: return "Nein";
                default: return "OK";
            }
        }

        private static Icon Symbol(MessageBoxIcon icon)
        {
            switch (icon)
            {
                // Information and Warning have the same enum values as Asterisk and Exclamation,
                // so those cases cover them as well.
                case MessageBoxIcon.Asterisk: return SystemIcons.Information;
                case MessageBoxIcon.Error: return SystemIcons.Error;
                case MessageBoxIcon.Exclamation: return SystemIcons.Warning;
                case MessageBoxIcon.Question: return SystemIcons.Question;
                default: return null;
            }
        }
    }
}
