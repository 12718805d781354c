namespace SpreadsheetML
{
    /// <summary>
    /// Horizontal alignement
    /// </summary>
    /// <remarks>see also http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#c_xmlss_styleformathorizontalalignment </remarks>
    public enum eStyleAlignmentHorizontal
    {
        /// <summary>
        /// Automatic is 0, so the default value of the enum means Automatic; notSet must be
        /// assigned explicitly.
        /// </summary>
        Automatic = 0,
        Left = 1,
        Center = 2,
        Right = 3,
        Fill = 4,
        Justify = 5,
        CenterAcrossSelection = 6,
        Distributed = 7,
        JustifyDistributed = 8,
        /// <summary>
        /// No alignement is set
        /// </summary>
        notSet = 9
    }
}
