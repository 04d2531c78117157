/*
 * Enumerates the optimization modes a caller can choose: None, Guillotine and
 * GuillotineMultiStage.
 */
namespace Calronia.Optimize.Enumeration
{
    public enum OptimizeType
    {
        None, Guillotine, GuillotineMultiStage
    }
}
