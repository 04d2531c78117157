// Stand-in for the CAD host's API interop (interop.ValvaVik): the interfaces the parts call,
// with only the members they call, as plain .NET types (no COM). One scene object implements
// every interface the code casts it to (see HostScene): an element is IZElement, IZPart,
// IZAssembly, IZSceneElement, IZConnectorMgr, IZSheetMetalPart ...; the application is IZBaseApp,
// IZBaseAppOptions, IZBaseAppSetups, IZMathUtility, IZObjectCreator; a body is IZBody,
// IZBodyFace, IZBodyEdge, IZBodyVertex. Default members are C# indexers (VB sees them as
// default properties named Item).
using System;

namespace interop.ValvaVik
{
    public interface IZBaseApp
    {
        IZSceneDoc ActiveDoc { get; set; }
        string ApplicationVersion { get; }
        IZAttributeMgr AttributeMgr { get; }
        IZFrame Frame { get; }
        int GetAddinLicenseType(int addinId);
        object GetAllOpenDocs();
        int GetOpenDocsCount();
        IZDoc GetOpenDocByName(string name);
        IZDoc OpenFile(string fileName, bool readOnly);
        IZDoc OpenNewDoc(eZDocType type, bool useTemplate, bool visible, string template);
        void RunCommand(eZCommand command);
        ZEnvironmentMgr EnvironmentMgr { get; }
    }

    public interface IZBaseAppOptions
    {
        ZGeneralOptions General { get; }
    }

    public interface IZBaseAppSetups
    {
        bool SilentMode { get; set; }
        ZObjExportSetup ObjExportSetup { get; }
        ZIgesExportSetup IgesExportSetup { get; }
    }

    public interface IZMathUtility
    {
        IZMathMatrix CreateMathMatrix(object data);
    }

    public interface IZObjectCreator
    {
        IZCameraUtil CreateCameraUtil(object centerOfInterest, object position, object up);
    }

    public interface IZFrame
    {
        long HWND { get; }
        void GetWindowRect(ref int left, ref int top, ref int right, ref int bottom);
    }

    public interface IZDoc
    {
        string Name { get; }
        eZDocType Type { get; }
        string FileGUID { get; }
        bool Modified { get; }
        void SetModifiedFlag(bool modified);
        void Close2(bool discardChanges);
        IZCustomDocPropertiesMgr CustomDocPropertiesMgr { get; }
    }

    public interface IZSceneDoc : IZDoc
    {
        IZSelectionMgr SelectionMgr { get; }
        IZConfigurationMgr ConfigurationMgr { get; }
        ZWindowMgr WindowMgr { get; }
        ZCameraMgr CameraMgr { get; }
        IZElement GetTopElement();
        object[] GetChildElements();
        int GetChildrenElementsCount();
        IZElement GetFirstChild();
        IZElement GetNextChild();
        IZElement ImportModel(string fileName, bool asLink = false);
        IZWire CreateWire();
        void Redraw();
        void Update();
        void UpdateBrowser(uint flags);
        void UpdateGraphics(uint flags);
        void ExportImage2(string fileName, eZImageFormat format, int width, int height, bool fit, object elementIds);
    }

    public interface IZSceneDocUtility
    {
        IZElement GetElementById(int id);
    }

    public interface IZSelectionMgr
    {
        bool SelectionsAvailable { get; }
        object[] GetSelectedElements();
        void RemoveAllFromSelection();
        void AddElementToSelection(IZElement element, bool update);
        void RemoveElementFromSelection(IZElement element);
        IZArray GetSelectedElementsZArray();
        void HideSelectedElements();
        void UnhideAllElements();
    }

    public interface IZElement
    {
        int Id { get; }
        string Name { get; set; }
        eZElementType Type { get; }
        IZBaseApp Application { get; }
        IZSceneDoc OwningDoc { get; }
        IZAttributeMgr AttributeMgr { get; }
        IZElement GetParent();
        IZElement GetFirstChild();
        IZElement GetNextChild();
        object[] GetChildren();
        int GetChildrenCount();
        ZArray GetChildrenZArray();
        bool GetStateStatus(eZElementState state);
        void SetSuppressState(bool suppressed);
        void SetDirtyFlag(eZDirtyFlag flag);
        void Remove();
        IZCustomPropMgr CustomPropMgr(bool create = true);
        IZCustomPropMgr get_CustomPropMgr(bool create);
        IZCustomPropMgr CustomProps(bool create = true);
        IZCustomPropMgr GetCustomPropMgr(bool create = true);
        /// <summary>Default member: element(True) is its custom property manager.</summary>
        IZCustomPropMgr this[bool create] { get; }
    }

    public interface IZAssembly
    {
        string BOMPartNumber { get; set; }
        string BOMDescription { get; set; }
        bool IncludedInBOM { get; set; }
        bool IsHidden { get; set; }
        bool UseUserSetBOMQuantity { get; set; }
        int UserSetBOMQuantity { get; set; }
        void SetExpansionStateInBOM(bool expand, bool showAsPart);
        bool GetExpansionStateInBOM(out bool showAsPart);
        void AddChild(IZElement child);
        IZElement AddChildFromExternalFile(string fileName, bool asLink);
        void SaveAs(string fileName, bool saveCopy);
        void Export(string fileName, eZModelType type);
        object GetBoundingBox(bool global);
    }

    public interface IZPart
    {
        string BOMPartNumber { get; set; }
        string BOMDescription { get; set; }
        bool IncludedInBOM { get; set; }
        bool IsHidden { get; set; }
        bool UseUserSetBOMQuantity { get; set; }
        int UserSetBOMQuantity { get; set; }
        ZBody GetBody(bool create);
        void SaveAs(string fileName, bool saveCopy);
        void Export(string fileName, eZModelType type);
    }

    public interface IZSheetMetalPart
    {
        bool IsFolded { get; }
    }

    public interface IZPartFeatureMgr
    {
        object[] GetFeatures();
        int GetFeaturesCount();
    }

    public interface IZFeature
    {
        eZFeatureType Type { get; }
        eZOperationType OperationType { get; }
    }

    public interface IZSizeBox
    {
        double Length { get; }
        double Width { get; }
        double Height { get; }
    }

    public interface IZSweepFeature
    {
        IZProfile CrossSection { get; }
    }

    public interface IZPattern
    {
        object GetNumber(eZPatternParamType type);
        object GetDistance(eZPatternParamType type);
        void SetNumber(eZPatternParamType type, int number);
        void SetDistance(eZPatternParamType type, double distance);
        IZArray MasterShapesZArray { get; }
        object GetSlavesForGivenMasterZArray(IZElement master);
    }

    public interface IZSceneElement
    {
        object[] CreateCopies(int count, object matrix);
        object[] CreateLinks(int count, object matrix);
        void Unlink();
        int GetInternallyLinkedElementsCount();
        object GetInternallyLinkedElements();
        ZMathMatrix GetPositionTransform();
        void SetPositionTransform(object matrix);
        ZMathMatrix GetTransformToParent();
        ZMathMatrix GetTransformToGlobal();
    }

    public interface IZConnectorMgr
    {
        int GetConnectorsCount();
        void RemoveConnectorByIndex(int index);
        IZMathMatrix GetConnectorTransformByIndex(int index);
    }

    public interface IZBody
    {
        object GetFaceIds();
        object GetEdgeIds();
        int GetFacesCount();
        object GetPosition(int vertexId);
        object GetBoundingBox();
    }

    public interface IZBodyFace
    {
        IZFace GetFace(int faceId);
        eZSurfaceType GetFaceType(int faceId);
        void GetFaceMidInfo(int faceId, ref ZMathPoint point, ref ZMathVector normal);
        object GetFaceBoundingBox(int faceId);
        /// <summary>Default member: face(id) is its surface type.</summary>
        eZSurfaceType this[int faceId] { get; }
    }

    public interface IZBodyEdge
    {
        IZEdgeCurve GetEdge(int edgeId);
        void GetEdgeFaceIds(int edgeId, ref object faceIds);
        void GetEdgeStartInfo(int edgeId, ref ZMathPoint point, ref ZMathVector tangent);
        void GetEdgeMidInfo(int edgeId, ref ZMathPoint point, ref ZMathVector tangent);
        void GetEdgeEndInfo(int edgeId, ref ZMathPoint point, ref ZMathVector tangent);
        /// <summary>Default member: edge(id) is its curve type.</summary>
        eZCurve3DType this[int edgeId] { get; }
    }

    public interface IZBodyVertex
    {
        object GetPosition(int vertexId);
    }

    public interface IZFace
    {
        void GetArea(double accuracy, ref double achievedAccuracy, ref double area);
    }

    public interface IZEdgeCurve
    {
        void GetParameterRange(ref double start, ref double end);
        void Evaluate(double param, ref ZMathPoint point, ref ZMathVector normal, ref ZMathVector tangent);
    }

    public interface IZProfile
    {
        object GetCurveIds();
        eZCurve2DType GetCurveType(int curveId);
        void EvaluateCurve(int curveId, double param, ref object point, ref object vectors);
        void GetProfileXYAxes(ref object xAxis, ref object yAxis, ref object normal);
        void GetLineData(int curveId, ref object start, ref object end);
        void GetCircleData(int curveId, ref object center, ref object radius);
        void GetArcData(int curveId, ref object center, ref object radius, ref object startAngle, ref object arcAngle);
    }

    public interface IZWire
    {
        void CreateLine(object start, object end, int index);
    }

    public interface IZMathMatrix
    {
        object Data { get; }
        void GetTranslation(ref double x, ref double y, ref double z);
        void MultiplyBy(IZMathMatrix matrix);
    }

    public interface IZMathPoint
    {
        double X { get; set; }
        double Y { get; set; }
        double Z { get; set; }
    }

    public interface IZMathVector
    {
        double X { get; set; }
        double Y { get; set; }
        double Z { get; set; }
    }

    public interface IZAttributeMgr
    {
        IZAttributeSet GetAttributeSet(string name);
        IZAttributeSet CreateAttributeSet(string name);
        void RemoveAttributeSet(string name);
    }

    public interface IZAttributeSet
    {
        void Add(string name, object value, bool persistent = false);
        /// <summary>Default member: set(name) is the attribute of that name.</summary>
        IZAttribute this[string name] { get; }
    }

    public interface IZAttribute
    {
        string Name { get; }
        object AttributeValue { get; set; }
    }

    public interface IZCustomPropMgr
    {
        int Count { get; }
        void GetAt(int index, out string name, out object value);
        object GetValueByName(string name);
        void AddCustomProp(string name, object value, bool overwrite);
        void RemoveAt(int index);
        void RemoveByName(string name);
    }

    public interface IZCustomDocPropertiesMgr
    {
        int PropertyCount { get; }
        string GetPropertyNameAtIndex(int index);
        /// <summary>Default member: mgr(name) reads or writes a document property.</summary>
        object this[string name] { get; set; }
    }

    public interface IZConfigurationMgr
    {
        IZConfiguration DefaultConfiguration { get; }
        IZConfiguration ActiveConfiguration { get; }
    }

    public interface IZConfiguration
    {
        string Name { get; }
        bool IsDefault { get; }
        void Activate(bool update);
    }

    public interface IZCamera
    {
        object Position { get; set; }
        object CenterOfInterest { get; set; }
        object Up { get; set; }
        double FieldOfView { get; set; }
    }

    public interface IZCameraUtil
    {
        void SpinDown(double angle);
        void GetData(ref object centerOfInterest, ref object position, ref object up);
    }

    public interface IZArray
    {
        void Count(out int count);
        void Get(int index, out object item);
    }

    // ---- add-in and ribbon API ----

    /// <summary>What an add-in implements; the host calls InitSelf with its site on start.</summary>
    public interface IZAddinServer
    {
        void InitSelf(ZAddinSite site);
        void DeInitSelf();
    }

    public interface IZRibbonComboBox
    {
        int Count { get; }
        int CurSel { get; set; }
        void InsertItem(int index, string text);
    }
}
