// Stand-in für Infragistics (Infragistics.Win.UltraWinTabControl): UltraTabControl ist ein WinForms-TabControl,
// UltraTabPageControl eine TabPage, UltraTab der Reiter einer Seite.
using System;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTabControl
{
    public delegate void SelectedTabChangedEventHandler(object sender, SelectedTabChangedEventArgs e);

    public class SelectedTabChangedEventArgs : EventArgs
    {
        public SelectedTabChangedEventArgs(UltraTab tab) { Tab = tab; }

        public UltraTab Tab { get; }
    }

    /// <summary>Der Reiter einer Seite.</summary>
    public class UltraTab
    {
        private readonly TabPage _seite;

        internal UltraTab(TabPage seite) { _seite = seite; }

        /// <summary>Ist die Seite die gewählte; true wählt sie.</summary>
        public bool Selected
        {
            get
            {
                TabControl tc = _seite.Parent as TabControl;
                return tc != null && tc.SelectedTab == _seite;
            }
            set
            {
                TabControl tc = _seite.Parent as TabControl;
                if (value && tc != null) tc.SelectedTab = _seite;
            }
        }
    }

    public class UltraTabPageControl : TabPage
    {
        private UltraTab _tab;

        public UltraTab Tab { get { return _tab ?? (_tab = new UltraTab(this)); } }
    }

    /// <summary>Steuerelemente, die auf allen Seiten stehen.</summary>
    public class UltraTabSharedControlsPage : Panel
    {
    }

    public class UltraTabsCollection
    {
        private readonly UltraTabControl _besitzer;

        internal UltraTabsCollection(UltraTabControl besitzer) { _besitzer = besitzer; }

        public UltraTab this[int index] { get { return _besitzer.TabFuer(_besitzer.TabPages[index]); } }
    }

    public class UltraTabControl : TabControl, System.ComponentModel.ISupportInitialize
    {
        private readonly UltraTabsCollection _tabs;
        private readonly System.Collections.Generic.Dictionary<TabPage, UltraTab> _fremde = new System.Collections.Generic.Dictionary<TabPage, UltraTab>();

        public UltraTabControl() { _tabs = new UltraTabsCollection(this); }

        public UltraTabsCollection Tabs { get { return _tabs; } }

        public event SelectedTabChangedEventHandler SelectedTabChanged;

        internal UltraTab TabFuer(TabPage seite)
        {
            UltraTabPageControl eigene = seite as UltraTabPageControl;
            if (eigene != null) return eigene.Tab;
            UltraTab tab;
            if (!_fremde.TryGetValue(seite, out tab)) _fremde[seite] = tab = new UltraTab(seite);
            return tab;
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            if (SelectedTab != null) SelectedTabChanged?.Invoke(this, new SelectedTabChangedEventArgs(TabFuer(SelectedTab)));
        }

        void System.ComponentModel.ISupportInitialize.BeginInit() { }

        void System.ComponentModel.ISupportInitialize.EndInit() { }
    }
}
