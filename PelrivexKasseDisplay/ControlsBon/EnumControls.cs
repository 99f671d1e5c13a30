namespace Pelrivex.Kasse.Display.ControlsBon
{
    /// <summary>
    /// Enum welche mir sagt welcher control type sich dahinter verbirgt
    /// </summary>
    public enum EnumControls
    {
        /// <summary>
        /// Label is the first member and thus the default value zero of an unset field.
        /// </summary>
        Label,
        /// <summary>
        /// Bild
        /// </summary>
        PictureBox
    }
}
