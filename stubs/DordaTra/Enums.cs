// Stand-in: the enums of the CAD host's automation interop (DordaTra) that the parts use.
// Values the parts rely on: triCompoundShape = EyeAssemblyComponentTypes.triPart = 1 (compared
// with a shape's Type and with the literal 1); triX/triY/triZ = 1/2/3 (mixed with axis numbers);
// a shape Type > 0 means a real shape.
namespace DordaTra
{
    /// <summary>Kinds of component a shape carries (shape.Components(kind)).</summary>
    public enum EyeShapeComponentTypes
    {
        triParameters = 1,
        triUIBehavior = 2,
        triAddOn = 3,
        triGroup = 4,
        triHistory = 5,
        triVariable = 6,
        triPosition = 7,
        triSizeBox = 8,
        triProfile = 9,
        triPath = 10,
        triPathSweep = 11,
        triProfileGroup = 12,
        triWire = 13,
        triShapeFinish = 14,
        triSweep = 15,
        triPartShape = 16
    }

    /// <summary>Shape types (shape.Type); 0 is no shape.</summary>
    public enum EyeShapeTypes
    {
        triNoShape = 0,
        triCompoundShape = 1,
        triGroupShape = 2,
        triProfileShape = 3,
        triExtrudeShape = 4,
        triTurnShape = 5,
        triGeneralSweepShape = 6
    }

    public enum EyeAssemblyComponentTypes
    {
        triPart = 1,
        triAssembly = 2
    }

    public enum EyeSelectedItemsTypes
    {
        triShape = 1,
        triTreeShape = 2
    }

    public enum EyeSelectActionType
    {
        triSelectReplace = 0,
        triSelectAdd = 1,
        triSelectRemove = 2
    }

    public enum EyeHitElementTypes
    {
        triElementHitTypeNone = 0,
        triElementHitTypeFace = 1,
        triElementHitTypeEdge = 2,
        triElementHitTypeVertex = 3
    }

    /// <summary>Slots of a variable component: Variable(kind, index).</summary>
    public enum EyeVariableComponentVariables
    {
        triNumber = 1,
        triName = 2
    }

    public enum EyeVariableComponentType
    {
        triNumberVariable = 1,
        triNameVariable = 2
    }

    public enum EyePositionAndAnchorComponentVariables
    {
        triX = 1,
        triY = 2,
        triZ = 3,
        triRotX = 4,
        triRotY = 5,
        triRotZ = 6,
        triRotAngle = 7,
        triMirror = 8,
        triAnchorRotX = 9,
        triAnchorRotY = 10,
        triAnchorRotZ = 11,
        triAnchorRotAngle = 12
    }

    public enum EyeParameterTypes
    {
        triParameterTypeNumber = 0,
        triParameterTypeLength = 1,
        triParameterTypeAngle = 2
    }

    public enum EyeBehaviorComponentVariables
    {
        triDoubleClickEvent = 1,
        triDropEvent = 2,
        triPostUpdateEvent = 3
    }

    public enum EyeEventActions
    {
        triNoAction = 0,
        triExecuteAddOn = 1
    }

    public enum EyeAddOnComponentVariables
    {
        triClassID = 1
    }

    public enum EyeShapeKernelTypes
    {
        triACIS = 1,
        triParasolid = 2
    }

    public enum EyeSizeboxComponentVariables
    {
        triLength = 1,
        triWidth = 2,
        triHeight = 3,
        triHideLengthHandles = 4,
        triHideWidthHandles = 5,
        triHideHeightHandles = 6,
        triDisplayType = 7
    }

    public enum EyeSizeboxDisplayTypes
    {
        triNoDisplay = 0,
        triDisplayBox = 1
    }

    public enum EyeScalarBTypes
    {
        triConstructionGeometry = 1,
        triInfiniteConstruction = 2,
        triReferencePath = 3
    }

    public enum EyeShapeOperationTypes
    {
        triAdd = 0,
        triSubtract = 1,
        triIntersect = 2
    }

    public enum EyeSolidComponentVariables
    {
        triOperationType = 1,
        triExtrudeDistUp = 2,
        triDraftPlaneTop = 3,
        triDraftPlaneBottom = 4,
        triDraftPlaneOrientTop = 5,
        triDraftPlaneOrientBottom = 6
    }

    public enum EyeShapeComponentVariableTypes
    {
        triVariableNumber = 1,
        triVariableName = 2
    }

    public enum EyeTypes
    {
        triHolePart = 1,
        triMultiHolePart = 2
    }
}
