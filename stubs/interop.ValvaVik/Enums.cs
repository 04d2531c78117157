// Stand-in: the host API enums the parts use. Where the files spell one member several ways
// (Z_ELEMENT_ASSEMBLY / ID_ELEMENT_ASSEMBLY / zDoc ...), each spelling is here once, with one value.
namespace interop.ValvaVik
{
    public enum eZElementType
    {
        Z_ELEMENT_UNKNOWN = 0,
        Z_ELEMENT_ASSEMBLY = 1,
        Z_ELEMENT_PART = 2,
        Z_ELEMENT_SHEETMETAL_PART = 3,
        Z_ELEMENT_WIRE = 4,
        Z_ELEMENT_WIRE_PART = 5,
        Z_ELEMENT_FACET_PART = 6,
        Z_ELEMENT_PROFILE_PART = 7,
        Z_ELEMENT_FEATURE = 8,
        Z_ELEMENT_CHAMFER = 9,
        Z_ELEMENT_BLEND = 10,
        Z_ELEMENT_PATTERN = 11,
        Z_ELEMENT_SESSION = 12,
        Z_ELEMENT_MACRO = 13,
        ID_ELEMENT_ASSEMBLY = Z_ELEMENT_ASSEMBLY,
        ID_ELEMENT_PART = Z_ELEMENT_PART,
        ID_ELEMENT_MACRO = Z_ELEMENT_MACRO,
        zDoc = Z_ELEMENT_ASSEMBLY,
        zPart = Z_ELEMENT_PART,
        zSheetMetal = Z_ELEMENT_SHEETMETAL_PART,
        zFeature = Z_ELEMENT_FEATURE,
        zChamfer = Z_ELEMENT_CHAMFER,
        zBlend = Z_ELEMENT_BLEND,
        zPattern = Z_ELEMENT_PATTERN,
        zSession = Z_ELEMENT_SESSION
    }

    public enum eZElementState
    {
        Z_NORMAL = 0,
        Z_SUPPRESSED = 1,
        Z_INVALID = 2,
        Z_NOFACE = 3,
        Z_HIDDEN = 4,
        zHidden = Z_HIDDEN
    }

    public enum eZCurve2DType
    {
        Z_CURVE2D_NOT_SUPPORTED = 0,
        Z_CURVE2D_LINE = 1,
        Z_CURVE2D_ARC = 2,
        Z_CURVE2D_CIRCLE = 3,
        Z_CURVE2D_FILLET = 4,
        Z_CURVE2D_ELLIPSE = 5,
        Z_CURVE2D_ELLIPTICALARC = 6,
        Z_CURVE2D_BEZIER = 7,
        Z_CURVE2D_BSPLINE = 8,
        Z_CURVE2D_INTERPOLATION_SPLINE = 9,
        Z_CURVE2D_POLYLINE = 10
    }

    public enum eZCurve3DType
    {
        Z_CURVE3D_NOT_SUPPORTED = 0,
        Z_CURVE3D_LINE = 1,
        Z_CURVE3D_ARC = 2,
        Z_CURVE3D_CIRCLE = 3,
        Z_CURVE3D_FILLET = 4,
        Z_CURVE3D_ELLIPSE = 5,
        Z_CURVE3D_ELLIPTICALARC = 6
    }

    public enum eZSurfaceType
    {
        Z_SURFACE_NOT_SUPPORTED = 0,
        Z_SURFACE_PLANE = 1,
        Z_SURFACE_CYLINDER = 2,
        Z_SURFACE_CONE = 3,
        Z_SURFACE_SPHERE = 4,
        Z_SURFACE_TORUS = 5
    }

    public enum eZDocType
    {
        Z_SCENE = 0,
        Z_DRAWING = 1,
        Z_PART_DOCUMENT = 2,
        zPartDocument = Z_PART_DOCUMENT
    }

    public enum eZDirtyFlag
    {
        Z_DIRTY_NONE = 0,
        Z_DIRTY_SELF = 1,
        Z_DIRTY_GRAPHICS = 2,
        zSelf = Z_DIRTY_SELF
    }

    public enum eZModelType
    {
        Z_MODEL_SAT_R16 = 1,
        Z_MODEL_IGES = 2,
        Z_MODEL_STEP = 3,
        Z_MODEL_X_T_160 = 4,
        Z_MODEL_WAVEFRONG_OBJ = 5
    }

    public enum eZEndOfLineType
    {
        Z_PC = 0,
        Z_UNIX = 1,
        Z_MAC = 2
    }

    public enum eZOperationType
    {
        Z_ADD = 0,
        Z_SUBTRACT = 1,
        Z_INTERSECT = 2,
        zCut = Z_SUBTRACT
    }

    public enum eZFeatureType
    {
        Z_FEATURE_UNKNOWN = 0,
        Z_FEATURE_BLEND = 1,
        Z_FEATURE_CHAMFER = 2,
        Z_FEATURE_DRAFT = 3
    }

    public enum eZIgesOutputFormat
    {
        Z_IGES_SURFACE = 0,
        Z_IGES_SOLID = 1
    }

    public enum eZImageFormat
    {
        Z_IMAGE_BMP = 0,
        Z_IMAGE_JPG = 1,
        Z_IMAGE_PNG = 2
    }

    public enum eZPatternParamType
    {
        zNumber = 0,
        zDistance = 1
    }

    public enum eZCommand
    {
        Z_CMD_RECREATE_DISPLAY = 1
    }

    /// <summary>Referenced by part 006's projected-curve collection.</summary>
    public enum eZEntityType
    {
        Z_ENTITY_UNKNOWN = 0,
        Z_ENTITY_FACE = 1,
        Z_ENTITY_EDGE = 2,
        Z_ENTITY_VERTEX = 3
    }
}
