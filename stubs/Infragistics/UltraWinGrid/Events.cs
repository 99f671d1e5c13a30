// Stand-in für Infragistics (Infragistics.Win.UltraWinGrid): Ereignisdaten und Delegaten des UltraGrid.
using System;
using System.ComponentModel;

namespace Infragistics.Win.UltraWinGrid
{
    public delegate void InitializeLayoutEventHandler(object sender, InitializeLayoutEventArgs e);
    public delegate void DoubleClickRowEventHandler(object sender, DoubleClickRowEventArgs e);
    public delegate void CellEventHandler(object sender, CellEventArgs e);
    public delegate void BandEventHandler(object sender, BandEventArgs e);
    public delegate void AfterColPosChangedEventHandler(object sender, AfterColPosChangedEventArgs e);
    public delegate void AfterRowFilterChangedEventHandler(object sender, AfterRowFilterChangedEventArgs e);
    public delegate void BeforeColumnChooserDisplayedEventHandler(object sender, BeforeColumnChooserDisplayedEventArgs e);
    public delegate void BeforeCustomRowFilterDialogEventHandler(object sender, BeforeCustomRowFilterDialogEventArgs e);

    public class InitializeLayoutEventArgs : EventArgs
    {
        internal InitializeLayoutEventArgs(UltraGridLayout layout) { Layout = layout; }

        public UltraGridLayout Layout { get; }
    }

    public class DoubleClickRowEventArgs : EventArgs
    {
        public DoubleClickRowEventArgs(UltraGridRow row) : this(row, RowArea.DataArea) { }

        public DoubleClickRowEventArgs(UltraGridRow row, RowArea rowArea)
        {
            Row = row;
            RowArea = rowArea;
        }

        public UltraGridRow Row { get; }

        /// <summary>
        /// Internal here, so code outside this assembly cannot read it, whereas Infragistics
        /// exposes RowArea publicly.
        /// </summary>
        internal RowArea RowArea { get; }
    }

    public class CellEventArgs : EventArgs
    {
        internal CellEventArgs(UltraGridCell cell) { Cell = cell; }

        public UltraGridCell Cell { get; }
    }

    public class BandEventArgs : EventArgs
    {
        internal BandEventArgs(UltraGridBand band) { Band = band; }

        public UltraGridBand Band { get; }
    }

    public class AfterColPosChangedEventArgs : EventArgs
    {
        internal AfterColPosChangedEventArgs(PosChanged posChanged) { PosChanged = posChanged; }

        public PosChanged PosChanged { get; }
    }

    public class AfterRowFilterChangedEventArgs : EventArgs
    {
        internal AfterRowFilterChangedEventArgs(ColumnFilter filter) { NewColumnFilter = filter; }

        /// <summary>
        /// Internal here, so outside handlers cannot read the new filter, whereas Infragistics
        /// makes NewColumnFilter public.
        /// </summary>
        internal ColumnFilter NewColumnFilter { get; }
    }

    /// <summary>
    /// Carries only Cancel, whereas Infragistics also passes the column chooser dialog to the
    /// handler.
    /// </summary>
    public class BeforeColumnChooserDisplayedEventArgs : CancelEventArgs
    {
    }

    public class BeforeCustomRowFilterDialogEventArgs : CancelEventArgs
    {
        internal BeforeCustomRowFilterDialogEventArgs(CustomRowFiltersDialog dialog) { CustomRowFiltersDialog = dialog; }

        public CustomRowFiltersDialog CustomRowFiltersDialog { get; }
    }
}
