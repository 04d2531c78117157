// Stand-in for Infragistics.Shared.ResourceCustomizer of the grid vendor's shared assembly.
// 002_part's ResourceCustomizerLocator only creates one instance; no other member is called.
namespace Infragistics.Shared
{
    public class ResourceCustomizer
    {
        public ResourceCustomizer()
        {
        }
    }
}
