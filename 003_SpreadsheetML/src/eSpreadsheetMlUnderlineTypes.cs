/*
 * Lists underline kinds from None through DoubleAccounting, with NotSet last, holding the value
 * five.
 */
using System;

namespace SpreadsheetML
{
    /// <summary>
    /// Allowed underline Types
    /// </summary>
    public enum eSpreadsheetMlUnderlineTypes
    {
        None,
        Single,
        Double,
        SingleAccounting,
        DoubleAccounting,
        NotSet
    }
}
