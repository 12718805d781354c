namespace SpreadsheetML
{
    /// <summary>
    /// All accepted Interior patterns see <see href="http://msdn.microsoft.com/en-us/library/office/aa140066(v=office.10).aspx#c_xmlss_interiorpatternstyle"/>
    /// </summary>
    public enum eSpreadsheetMlInteriorPattern
    {
        /// <summary>
        /// a pattern wasn't set
        /// </summary>
        NotSet,
        /// <summary>
        /// Unlike the other enums, NotSet is 0 here, so the default value means that no pattern was
        /// set, while None is an explicit choice.
        /// </summary>
        None,
        Solid,
        /// <summary>75% gray pattern</summary>
        Gray75,
        /// <summary>50% gray pattern</summary>
        Gray50,
        /// <summary>25% gray pattern</summary>
        Gray25,
        /// <summary>12.5% gray pattern</summary>
        Gray125,
        /// <summary>6.25% gray pattern</summary>
        Gray0625,
        HorzStripe,
        VertStripe,
        ReverseDiagStripe,
        DiagStripe,
        DiagCross,
        ThickDiagCross,
        ThinHorzStripe,
        ThinVertStripe,
        ThinReverseDiagStripe,
        ThinDiagStripe,
        ThinHorzCross,
        ThinDiagCross
    }
}
