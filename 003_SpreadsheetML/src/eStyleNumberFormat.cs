namespace SpreadsheetML
{
    /// <summary>
    /// All accepted Number-Formats
    /// </summary>
    /// see http://msdn.microsoft.com/en-us/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:numberformat
    public enum eStyleNumberFormat 
    {
        /// <summary>
        /// General is 0; fields default to NotSet through their initializers, otherwise General
        /// would be written.
        /// </summary>
        General,
        GeneralNumber,
        GeneralDate,
        LongDate,
        MediumDate,
        ShortDate,
        LongTime,
        MediumTime,
        ShortTime,
        Currency,
        EuroCurrency,
        Fixed,
        Standard,
        Percent,
        Scientific,
        YesNo,
        TrueFalse,
        /// <summary>
        /// NotSet and ExcelNumberFormatSyntax come after the named formats; the switch in
        /// CSpreadsheetMlStyle maps each member by name, not by number.
        /// </summary>
        OnOff,
        /// <summary>
        /// The value wasn't set
        /// </summary>
        NotSet,
        /// <summary>
        /// use <see cref="CSpreadsheetMlStyle"/>.<see cref="CSpreadsheetMlStyle.NumberFormatString"/>
        /// </summary>
        ExcelNumberFormatSyntax
    }
}
