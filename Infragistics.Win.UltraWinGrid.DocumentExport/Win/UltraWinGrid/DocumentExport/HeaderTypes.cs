namespace Infragistics.Win.UltraWinGrid.DocumentExport
{
    /// <summary>
    ///     Specifies the kind of header to which the header level belongs.
    /// </summary>
    public enum HeaderTypes
    {
        /// <summary>
        ///     The level refers to the band header. 
        /// </summary>
        BandHeader,

        /// <summary>
        ///     The level refers to the group header. 
        /// </summary>
        GroupHeader,

        /// <summary>
        ///     The level refers to the column header. 
        /// </summary>
        ColumnHeader
    }
}
