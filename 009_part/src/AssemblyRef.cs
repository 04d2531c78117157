/*
 * Compile-time string constants describing this assembly: its name, product and description text,
 * build configuration, a design-time assembly reference, and the base name for localized string
 * resources.
 */
using System;

internal class AssemblyRef
{
    public const string BaseResourceName = "Infragistics.Win.UltraWinGrid.ExcelExport.strings";

    internal const string AssemblyPrefix        = "Fensarix";
    internal const string DesignAssemblyPrefix  = "Fensarix";
    /// <summary>
    /// Written as a full assembly display name: simple name, version, culture and public key token.
    /// </summary>
    public const string Design = @"Fensarix.Win.v20.2.Design, Version=20.2.20202.46, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb";

    internal const string AssemblyName               = "Fensarix.Win.UltraWinGrid.ExcelExport.v20.2";
    internal const string AssemblyProduct            = "Fensarix.Win.UltraWinGrid.ExcelExport";
    internal const string AssemblyDescriptionBase    = "Infragistics UltraWinGrid Excel Export class library";
    internal const string Configuration              = "Release";
    internal const string ProductTitleSuffix         = "";
}
