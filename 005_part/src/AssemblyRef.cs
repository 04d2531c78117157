/*
 * Holds one shared resource customizer instance and constant strings that name the assembly, its
 * product and description, its string resource base name, its design-time assembly reference and
 * its build configuration.
 */
#region ResourceCustomizerLocator

internal class ResourceCustomizerLocator
{
	/// <summary>
	/// The static initializer creates this once per application domain, and readonly keeps it from
	/// being reassigned, so every access returns the same customizer.
	/// </summary>
	internal readonly static Infragistics.Shared.ResourceCustomizer Customizer = new Infragistics.Shared.ResourceCustomizer();
}

#endregion // ResourceCustomizerLocator

#region AssemblyRef

internal class AssemblyRef
{
    public const string BaseResourceName = "Infragistics.Win.UltraWinGrid.DocumentExport.strings";

    #region Constants

    private const string AssemblyPrefix = "Fensarix";

    #endregion //Constants

    #region AssemblyRef

    /// <summary>
    /// This is a fully qualified assembly name, so its version and public key token must exactly
    /// match the design assembly for the reference to resolve.
    /// </summary>
    public const string Design = "Fensarix.Win.v20.2.Design, Version=20.2.20202.46, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb";

	internal const string AssemblyName = @"Fensarix.Win.UltraWinGrid.DocumentExport.v20.2";

    internal const string AssemblyProduct = @"Fensarix.Win.UltraWinGrid.DocumentExport";

    internal const string AssemblyDescriptionBase = @"Infragistics UltraWinGrid Document Export class library";

    internal const string Configuration = @"Release";

    internal const string ProductTitleSuffix = @"";

    #endregion //AssemblyRef
}

#endregion //AssemblyRef
