namespace SpreadsheetML
{
    /// <summary>
    /// Reading Order
    /// </summary>
    /// <remarks>http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#c_xmlss_readingorder</remarks>
    public enum eStyleAlignmentReadingOrder
    {
        /// <summary>
        /// RightToLeft is 0, so an unassigned value of this type means RightToLeft; the field
        /// initializers use notSet.
        /// </summary>
        RightToLeft,
        LeftToRight,
        /// <summary>
        /// No value is set
        /// </summary>
        notSet
    }
}
