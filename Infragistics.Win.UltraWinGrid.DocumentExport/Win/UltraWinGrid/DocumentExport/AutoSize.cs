namespace Infragistics.Win.UltraWinGrid.DocumentExport
{
    /// <summary>
    ///     Specifies how a width of a column/height of a row is adjusted relative to content inside.
    /// </summary>
    public enum AutoSize
    { 
        /// <summary>
        ///      Width is not changed
        /// </summary>
        None, 

        /// <summary>
        ///     Columns width changed relative to their content.
        /// </summary>
        SizeColumnsToContent, 

        /// <summary>
        ///     Rows height changed relative to their content.
        /// </summary>
        SizeRowsToContent,

        /// <summary>
        ///     Columns width and rows height changed relative to their content.
        /// </summary>
        SizeColumnsAndRowsToContent 
    }
}
