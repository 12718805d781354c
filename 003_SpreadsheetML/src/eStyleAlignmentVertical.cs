namespace SpreadsheetML
{
    /// <summary>
    /// vertical Alignemens
    /// </summary>
    /// <remarks>http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#c_xmlss_styleformatverticalalignment</remarks>
    public enum eStyleAlignmentVertical
    {
        /// <summary>
        /// Excel decides wich Stlye is best
        /// </summary>
        Automatic,
        /// <summary>
        /// Top-align
        /// </summary>
        Top,
        /// <summary>
        /// Bottom-Align
        /// </summary>
        Bottom,
        /// <summary>
        /// Center vertical
        /// </summary>
        Center,
        /// <summary>
        /// Not set
        /// </summary>
        notSet
    }
}
