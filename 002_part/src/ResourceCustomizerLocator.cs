/*
 * Holds one shared resource customizer, created once when the class is first initialized.
 */
using Infragistics.Shared;
using System.Runtime.Versioning;

internal class ResourceCustomizerLocator 
{	
	public ResourceCustomizerLocator()
    {
    }

    internal static readonly ResourceCustomizer Customizer = new ResourceCustomizer();
}
