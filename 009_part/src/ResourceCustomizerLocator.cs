/*
 * Keeps one shared ResourceCustomizer, created once by the static initializer and reachable from
 * anywhere in the assembly.
 */
using Infragistics.Shared;

internal class ResourceCustomizerLocator
{
    internal static readonly Infragistics.Shared.ResourceCustomizer Customizer = new Infragistics.Shared.ResourceCustomizer();
}
