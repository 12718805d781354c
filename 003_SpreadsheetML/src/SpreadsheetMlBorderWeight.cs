namespace SpreadsheetML
{
    /// <summary>
    /// Weight (width) of a border line
    /// </summary>
    /// <remarks>see also http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_xmlss_lineweight</remarks>
    public enum SpreadsheetMlBorderWeight
    {
        /// <summary>
        /// The values equal the numbers written to ss:Weight, except Thick, which is written as
        /// 3; SetValues maps each member explicitly.
        /// </summary>
        Hairline = 0,
        Thin = 1,
        Medium = 2,
        Thick = 4,
        /// <summary>
        /// No weight is set
        /// </summary>
        NotSet = -1
    }
}
