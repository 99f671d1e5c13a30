// Stand-in für Infragistics (Infragistics.Win.UltraWinGrid): die Aufzählungen, die die Aufrufer nennen.
// Jeweils ein Default-Wert vorn, damit ungesetzte Eigenschaften nichts vorgeben.
using System;

namespace Infragistics.Win.UltraWinGrid
{
    /// <summary>
    /// Infragistics also has ActivateOnly between AllowEdit and NoEdit, so NoEdit and Disabled have
    /// different numeric values here.
    /// </summary>
    public enum Activation { AllowEdit, NoEdit, Disabled }

    public enum AllowAddNew { Default, No }

    public enum AllowColMoving { Default, NotAllowed, WithinBand }

    public enum AllowColSwapping { Default, NotAllowed, WithinBand }

    public enum AutoFitStyle { None, ResizeAllColumns, ExtendLastColumn }

    public enum ButtonDisplayStyle { Default, Always }

    public enum CellClickAction { Default, RowSelect }

    public enum ColumnStyle { Default, Button }

    /// <summary>Vergleichsarten einer Filterbedingung (gespeicherte Filter nennen sie beim Namen).</summary>
    public enum FilterComparisionOperator
    {
        /// <summary>
        /// Infragistics also defines Like, Match, Custom and more operators; those names cannot be
        /// parsed into this shorter enum.
        /// </summary>
        Equals, NotEquals, LessThan, LessThanOrEqualTo, GreaterThan, GreaterThanOrEqualTo,
        StartsWith, DoesNotStartWith, EndsWith, DoesNotEndWith, Contains, DoesNotContain
    }

    public enum FilterLogicalOperator { And, Or }

    public enum FilterOperandDropDownItems { Default, None, ListItems }

    public enum FilterOperandStyle { Default, Combo, DropDownList, Edit, UseColumnEditor }

    public enum FilterOperatorDefaultValue { Default, Equals, Contains, GreaterThanOrEqualTo, StartsWith }

    [Flags]
    public enum FilterOperatorDropDownItems
    {
        Default = 0, Equals = 1, NotEquals = 2, LessThanOrEqualTo = 4, GreaterThanOrEqualTo = 8, StartsWith = 16, Contains = 32
    }

    public enum FilterOperatorLocation { Default, Hidden, WithOperand }

    public enum FilterUIType { Default, FilterRow, HeaderIcons }

    public enum HeaderClickAction { Default, SortMulti, SortSingle }

    public enum PerformAutoSizeType { None }

    public enum PosChanged { Moved, Swapped }

    public enum RowArea { Cell, DataArea, PreRowScrollRegion }

    public enum RowFilterAction { Default, AppearancesOnly, DataSource }

    public enum RowSelectorHeaderStyle { Default, ColumnChooserButton }

    public enum RowSizing { Default, Fixed }

    public enum ScrollBounds { Default, ScrollToFill, ScrollToLastItem }

    public enum ScrollStyle { Default, Immediate }

    public enum Scrollbars { Default, Both, Vertical }

    public enum SelectType { Default, None }

    public enum SortIndicator { None, Ascending, Descending }

    public enum UltraGridAction { EnterEditMode }

    public enum ViewStyleBand { Default, OutlookGroupBy }
}
