namespace Infragistics.Win.UltraWinGrid.DocumentExport
{
    /// <summary>
    ///     Specifies the type of the image compressor used for compressing images in PDF documents.
    /// </summary>
    public enum ImageCompressorType
    {
        /// <summary>
        ///     FlateCompressor is used.
        /// </summary>
        Flate,

        /// <summary>
        ///     JPEGCompressor is used.
        /// </summary>
        JPEG
    }
}
