namespace SpreadsheetML
{
    /// <summary>
    /// All avaiable Font Families
    /// </summary>
    public enum eSpreadsheetMlFontFamily
    {
        /// <summary>
        /// NotSet is last, so a default of 0 means Automatic.
        /// </summary>
        Automatic,
        Decorative,
        Modern,
        Roman,
        Script,
        Swiss,
        NotSet
    }
}
