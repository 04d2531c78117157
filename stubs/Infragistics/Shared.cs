// Stand-in for Infragistics.Shared.SubObjectBase, the base of the tree's nodes and cells:
// an object that carries a Tag.
namespace Infragistics.Shared
{
    public abstract class SubObjectBase
    {
        public object Tag { get; set; }
    }
}
