namespace SpreadsheetML
{
    /// <summary>
    /// The way a color is given
    /// </summary>
    public enum SpreadsheetMlColorType
    {
        /// <summary>
        /// No color is set
        /// </summary>
        notSet,
        /// <summary>
        /// a rgb value (#RRGGBB)
        /// </summary>
        RGB,
        /// <summary>
        /// a named color
        /// </summary>
        namedWindowsColor
    }
}
