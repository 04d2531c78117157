/*
 * Classifies raw material by kind, with Unknown first so it is the default zero value.
 */
namespace Calronia.Optimize.Enumeration
{
    public enum RawMaterialType
    {
        Unknown,
        SheetWood, 
        SheetMetal, 
        SheetPlastic
    }
}
