/*
 * Constant strings for the assembly's identity: the resource base name, the name prefixes, the
 * full display name of a design-time assembly, and the product name, description and build
 * configuration.
 */
using System;
using System.Runtime.CompilerServices;
using System.Resources;
using System.Reflection;
using System.Runtime.Versioning;
using System.Drawing.Design;
using System.Security.Permissions;
using System.Windows.Forms;

internal class AssemblyRef
{

    public const string BaseResourceName = "Infragistics.Win.UltraWinGrid.WordWriter.strings";
    internal const string AssemblyPrefix = "Fensarix";

    internal const string DesignAssemblyPrefix = "Fensarix";


    /// <summary>
    /// These parts are joined at compile time into one full assembly display name (name, version,
    /// culture, public key token), so it can be used anywhere a constant is required.
    /// </summary>
    public const string Design = "Fensarix.Win.v20.2.Design" + ", Version=" +
        "20.2.20202.46" + ", Culture=neutral, PublicKeyToken=" +
        "7dd5c3163f2cd0cb";


    /// <summary>
    /// Joins the product name with a version suffix.
    /// </summary>
    internal const string AssemblyName = "Fensarix.Win.UltraWinGrid.WordWriter.v" +
        "20.2";
    internal const string AssemblyProduct = "Fensarix.Win.UltraWinGrid.WordWriter";
    internal const string AssemblyDescriptionBase = "Infragistics UltraWinGrid Word Writer" +
        " class library";
    internal const string Configuration = "Release";
    internal const string ProductTitleSuffix = "";    
}
