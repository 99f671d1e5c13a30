namespace Infragistics.Win.UltraWinGrid.DocumentExport
{
    /// <summary>
    ///     Specifies the identifier of an export property.
    /// </summary>
    public enum PropertyIds
    {
        /// <summary>
        ///     The property identifier string is "AutoSize".
        /// </summary>
        AutoSize = 1,

        /// <summary>
        ///     The property identifier string is "FileBuffer".
        /// </summary>
        FileBuffer,

        /// <summary>
        ///     The property identifier string is "ImageCompressorType".
        /// </summary>
        ImageCompressorType,

        /// <summary>
        ///     The property identifier string is "ImageTransparentMapColor".
        /// </summary>
        ImageTransparentMapColor,

        /// <summary>
        ///     The property identifier string is "Margins".
        /// </summary>
        Margins,

        /// <summary>
        ///     The property identifier string is "TargetPaperOrientation".
        /// </summary>
        TargetPaperOrientation,

        /// <summary>
        ///     The property identifier string is "TargetPaperSize".
        /// </summary>
        TargetPaperSize,

        /// <summary>
        ///     The property identifier string is "UseFileBuffer".
        /// </summary>
        UseFileBuffer
    }
}
