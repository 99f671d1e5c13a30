// Stand-in für Infragistics (Infragistics.Win.Misc.UltraDropDownButton und UltraPopupControlContainer):
// ein WinForms-Button, der das Steuerelement des Popup-Containers in einem ToolStripDropDown aufklappt.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
    public enum SplitButtonDisplayStyle { Default, DropDownButtonOnly }

    public class UltraDropDownButton : Button
    {
        private readonly AppearanceHalter _appearance;

        public UltraDropDownButton()
        {
            _appearance = new AppearanceHalter(() => _appearance.Wert.AnwendenAuf(this, null));
        }

        public Appearance Appearance { get { return _appearance.Wert; } set { _appearance.Wert = value; } }

        public UIElementButtonStyle ButtonStyle { get; set; }

        public SplitButtonDisplayStyle Style { get; set; }

        /// <summary>Liefert das aufzuklappende Steuerelement (ein UltraPopupControlContainer).</summary>
        public IPopupItemProvider PopupItemProvider { get; set; }

        /// <summary>Nach dem Schließen des Popups.</summary>
        public event EventHandler ClosedUp;

        private UltraPopupControlContainer Container { get { return PopupItemProvider as UltraPopupControlContainer; } }

        /// <summary>Klappt das Popup unter dem Knopf auf.</summary>
        public void DropDown()
        {
            UltraPopupControlContainer container = Container;
            if (container == null || container.PopupControl == null) return;
            CancelEventArgs abbruch = new CancelEventArgs();
            DroppingDown?.Invoke(this, abbruch);
            if (abbruch.Cancel) return;
            container.Zeigen(this, () => ClosedUp?.Invoke(this, EventArgs.Empty));
        }

        /// <summary>Schließt das Popup.</summary>
        public void CloseUp()
        {
            UltraPopupControlContainer container = Container;
            if (container != null) container.Schliessen();
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            DropDown();
        }

        /// <summary>Vor dem Aufklappen; Cancel verhindert es.</summary>
        public event CancelEventHandler DroppingDown;
    }

    /// <summary>Hält das Steuerelement, das ein Aufklapp-Knopf als Popup zeigt.</summary>
    public class UltraPopupControlContainer : Component, IPopupItemProvider
    {
        private ToolStripDropDown _popup;
        private ToolStripControlHost _host;
        private Action _geschlossen;
        private Form _formular;

        public UltraPopupControlContainer() { }

        public UltraPopupControlContainer(IContainer container) { container?.Add(this); }

        public Control PopupControl { get; set; }

        /// <summary>Nachdem das Popup aufgeklappt ist.</summary>
        public event EventHandler Opened;

        internal void Zeigen(Control besitzer, Action geschlossen)
        {
            Schliessen();
            Control inhalt = PopupControl;
            if (_popup == null)
            {
                _popup = new ToolStripDropDown { Padding = Padding.Empty, AutoSize = true };
                _popup.Closed += (s, e) =>
                {
                    Action fertig = _geschlossen;
                    _geschlossen = null;
                    fertig?.Invoke();
                };
            }
            if (_host == null || _host.Control != inhalt)
            {
                if (_host != null)
                {
                    _popup.Items.Remove(_host);
                    GC.SuppressFinalize(_host);  // der Host gäbe beim Aufräumen sein altes Steuerelement frei
                }
                // Das Steuerelement kann auf dem Formular liegen (so legen es die Aufrufer an): dort herausnehmen
                if (inhalt.Parent != null) inhalt.Parent.Controls.Remove(inhalt);
                _host = new ToolStripControlHost(inhalt) { Margin = Padding.Empty, Padding = Padding.Empty, AutoSize = false };
                _popup.Items.Add(_host);
            }
            // Das Popup (mit dem Steuerelement) wird mit dem Formular des Knopfs freigegeben
            Form formular = besitzer.FindForm();
            if (formular != null && formular != _formular)
            {
                _formular = formular;
                formular.Disposed += (s, e) => Dispose();
            }
            inhalt.Visible = true;
            _host.Size = inhalt.Size;
            _geschlossen = geschlossen;
            _popup.Show(besitzer, new Point(0, besitzer.Height));
            Opened?.Invoke(this, EventArgs.Empty);
        }

        internal void Schliessen()
        {
            if (_popup != null && _popup.Visible) _popup.Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && _popup != null) _popup.Dispose();
            base.Dispose(disposing);
        }
    }
}
