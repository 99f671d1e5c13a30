// Stand-in für Infragistics (Infragistics.Win.SupportDialogs): das Filtermenü der Spaltenköpfe eines UltraGrid.
// Eigener Code aus den Aufrufern geschrieben; das Raster baut das Menü aus diesen Werkzeugen.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using Infragistics.Shared;

namespace Infragistics.Win.SupportDialogs
{
    public static class Resources
    {
        public static ResourceCustomizer Customizer { get; } = new ResourceCustomizer();
    }
}

namespace Infragistics.Win.SupportDialogs.FilterUIProvider
{
    /// <summary>Ein Eintrag des Filtermenüs; Id nennt die Filterart ("Equals", "Between", "Custom Filter" ...).</summary>
    public class FilterTool
    {
        internal FilterTool(string id) { Id = id; }

        public string Id { get; }
    }

    /// <summary>Ein Untermenü ("Text Filters", "Number Filters", "Date Filters").</summary>
    public class FilterMenuTool : FilterTool
    {
        internal FilterMenuTool(string id, IEnumerable<FilterTool> tools) : base(id) { Tools = new FilterToolsCollection(tools); }

        public FilterToolsCollection Tools { get; }
    }

    public class FilterToolsCollection : IEnumerable
    {
        private readonly List<FilterTool> _liste;

        internal FilterToolsCollection(IEnumerable<FilterTool> tools) { _liste = new List<FilterTool>(tools); }

        public int Count { get { return _liste.Count; } }

        public FilterTool this[int index] { get { return _liste[index]; } }

        public void Remove(FilterTool tool) { _liste.Remove(tool); }

        public IEnumerator GetEnumerator() { return _liste.GetEnumerator(); }
    }

    public delegate void AfterMenuPopulateEventHandler(object sender, AfterMenuPopulateEventArgs e);

    /// <summary>Das Menü ist gefüllt und kann vor dem Zeigen noch geändert werden.</summary>
    public class AfterMenuPopulateEventArgs : EventArgs
    {
        internal AfterMenuPopulateEventArgs(List<FilterTool> menuItems) { MenuItems = menuItems; }

        public List<FilterTool> MenuItems { get; }
    }

    public class UltraGridFilterUIProvider : Component
    {
        public UltraGridFilterUIProvider() { }

        public UltraGridFilterUIProvider(IContainer container) { container?.Add(this); }

        public event AfterMenuPopulateEventHandler AfterMenuPopulate;

        internal void MenuGefuellt(List<FilterTool> menuItems)
        {
            AfterMenuPopulate?.Invoke(this, new AfterMenuPopulateEventArgs(menuItems));
        }
    }
}
