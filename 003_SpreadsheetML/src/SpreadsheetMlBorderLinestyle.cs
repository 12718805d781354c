using System;

namespace SpreadsheetML
{
    /// <summary>
    /// see http://msdn.microsoft.com/library/office/aa138104.aspx
    /// </summary>
    /// 
    /// <remarks>The Excel-XML-File-Format-Reference is off line - see also http://msdn.microsoft.com/de-de/library/xs0e7t3h.aspx
    /// http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#c_xmlss_borderlinestyle</remarks>
    public enum SpreadsheetMlBorderLinestyle
    {
        /// <summary>
        /// LineStyle="None"
        /// </summary>
        None,
        /// <summary>
        /// LineStyle="Continuous"
        /// </summary>
        Continuous,
        /// <summary>
        /// LineStyle="Dash"
        /// </summary>
        Dash,
        /// <summary>
        /// LineStyle="Dot"
        /// </summary>
        Dot,
        /// <summary>
        /// LineStyle="DashDot"
        /// </summary>
        DashDot,
        /// <summary>
        /// LineStyle="DashDotDot"
        /// </summary>
        DashDotDot,
        /// <summary>
        /// LineStyle="SlantDashDot"
        /// </summary>
        SlantDashDot,
        /// <summary>
        /// LineStyle="Double"
        /// </summary>
        Double,

        /// <summary>
        /// No Linestyle is set
        /// </summary>
        notSet
    }
}
