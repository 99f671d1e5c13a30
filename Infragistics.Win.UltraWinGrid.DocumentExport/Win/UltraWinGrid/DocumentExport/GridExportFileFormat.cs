namespace Infragistics.Win.UltraWinGrid.DocumentExport
{
    /// <summary>
    ///     Specifies the types of the document formats.
    /// </summary>
    public enum GridExportFileFormat
    {
        /// <summary>
        ///     Portable Document Format (PDF)
        /// </summary>
        PDF,

        /// <summary>
        ///     XML Paper Specification (XPS)
        /// </summary>
        XPS
    }
}
