// Stand-in: the host's type library as the maker's wrapper names it (namespace
// GARDENIAIronCADLib.DordaTra, reached by 015_SollaTra through the alias IC). The names below are
// the DordaTra enum values the part reads through that alias; they are the same values.
namespace GARDENIAIronCADLib.DordaTra
{
    public static class EyeShapeTypes
    {
        public const global::DordaTra.EyeShapeTypes triCompoundShape = global::DordaTra.EyeShapeTypes.triCompoundShape;
        public const global::DordaTra.EyeShapeTypes triGroupShape = global::DordaTra.EyeShapeTypes.triGroupShape;
    }

    public static class EyeShapeComponentTypes
    {
        public const global::DordaTra.EyeShapeComponentTypes triVariable = global::DordaTra.EyeShapeComponentTypes.triVariable;
        public const global::DordaTra.EyeShapeComponentTypes triPosition = global::DordaTra.EyeShapeComponentTypes.triPosition;
    }

    public static class EyeVariableComponentVariables
    {
        public const global::DordaTra.EyeVariableComponentVariables triNumber = global::DordaTra.EyeVariableComponentVariables.triNumber;
        public const global::DordaTra.EyeVariableComponentVariables triName = global::DordaTra.EyeVariableComponentVariables.triName;
    }
}
