// Stand-in für Infragistics (Infragistics.Win.UltraWinToolTip): Tooltips über den WinForms-ToolTip.
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolTip
{
    /// <summary>Text, Titel und Bild eines Tooltips.</summary>
    public class UltraToolTipInfo
    {
        public UltraToolTipInfo(string toolTipText, ToolTipImage toolTipImage, string toolTipTitle, DefaultableBoolean enabled)
        {
            ToolTipText = toolTipText;
            ToolTipImage = toolTipImage;
            ToolTipTitle = toolTipTitle;
            Enabled = enabled;
        }

        internal string ToolTipText { get; }

        internal ToolTipImage ToolTipImage { get; }

        internal DefaultableBoolean Enabled { get; }

        public string ToolTipTitle { get; set; }
    }

    public class UltraToolTipManager : Component
    {
        private readonly ToolTip _toolTip = new ToolTip();
        private readonly Dictionary<Control, UltraToolTipInfo> _infos = new Dictionary<Control, UltraToolTipInfo>();
        private Control _gezeigt;

        public UltraToolTipManager() { }

        public UltraToolTipManager(IContainer container) { container?.Add(this); }

        /// <summary>Verzögerung in Millisekunden, bis ein Tooltip erscheint.</summary>
        public int InitialDelay
        {
            get { return _toolTip.InitialDelay; }
            set { _toolTip.InitialDelay = value; }
        }

        public void SetUltraToolTip(Control control, UltraToolTipInfo info)
        {
            _infos[control] = info;
            bool aktiv = info != null && info.Enabled != DefaultableBoolean.False;
            // Hover tooltips get only the text; the title and image are used only by ShowToolTip,
            // whereas the Infragistics manager also shows them when the pointer rests on the
            // control.
            _toolTip.SetToolTip(control, aktiv ? info.ToolTipText : null);
        }

        /// <summary>Zeigt den Tooltip des Steuerelements sofort.</summary>
        public void ShowToolTip(Control control)
        {
            UltraToolTipInfo info;
            if (!_infos.TryGetValue(control, out info) || info == null || info.Enabled == DefaultableBoolean.False) return;
            HideToolTip();
            _toolTip.ToolTipTitle = info.ToolTipTitle ?? string.Empty;
            _toolTip.ToolTipIcon = info.ToolTipImage == ToolTipImage.Info ? ToolTipIcon.Info : ToolTipIcon.None;
            _toolTip.Show(info.ToolTipText, control, 0, control.Height);
            _gezeigt = control;
        }

        public void HideToolTip()
        {
            if (_gezeigt != null) _toolTip.Hide(_gezeigt);
            _gezeigt = null;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) _toolTip.Dispose();
            base.Dispose(disposing);
        }
    }
}
