' Stand-in for JalsarioMain.Utils (see Utils.vb): tree shapes and elements. Tree shapes, shapes and
' pages are the host's late-bound automation objects; elements are its API objects. A tree shape and
' its element share one id (tree shape tsid = element Id); a tree shape's instanceshape is the shape.
Imports DordaTra
Imports interop.ValvaVik

Partial Public Module Utils

#Region "Shape, tree shape and element"

    ''' <summary>The API element of a tree shape (the scene's top element for its root, id 0; Nothing when there is none).</summary>
    Public Function XFormTShapeToIZElement(ByVal objTShape As Object) As IZElement
        If objTShape Is Nothing Then Return Nothing
        Dim lID As Long = objTShape.tsid
        Dim cIZBaseApp As IZBaseApp = GetIZBaseApp(objTShape.application)
        Dim cDocUtility As IZSceneDocUtility = CType(cIZBaseApp.ActiveDoc, IZSceneDocUtility)
        Return cDocUtility.GetElementById(CInt(lID))
    End Function

    ''' <summary>The tree shape of an API element, searched in the page's scene tree.</summary>
    Public Function XformIZElementToTShape(ByVal objPage As Object, ByVal cIZElement As IZElement) As Object
        If cIZElement Is Nothing Then Return Nothing
        Return findTShapeById(objPage.shape.childshapes, CLng(cIZElement.Id))
    End Function

    ''' <summary>The API element of a shape.</summary>
    Public Function XformShapeToIZElement(ByVal objShape As Object) As IZElement
        Return XFormTShapeToIZElement(XFormShapeToTreeShape(objShape))
    End Function

    ''' <summary>The tree shape whose instance shape is objShape, searched in the whole scene of its page.</summary>
    Public Function XFormShapeToTreeShape(ByVal objShape As Object) As Object
        If objShape Is Nothing Then Return Nothing
        Return findTShapeOfShape(objShape.page.shape.childshapes, objShape)
    End Function

    ''' <summary>The tree shape whose instance shape is objShape, searched in a page or in a collection of tree shapes and their children.</summary>
    Public Function XFormShapeToTreeShape(ByVal objPageOrChildShapes As Object, ByVal objShape As Object) As Object
        If objShape Is Nothing OrElse objPageOrChildShapes Is Nothing Then Return Nothing
        Dim objChildShapes As Object = objPageOrChildShapes
        If IsPage(objPageOrChildShapes) Then objChildShapes = objPageOrChildShapes.shape.childshapes
        Return findTShapeOfShape(objChildShapes, objShape)
    End Function

    ''' <summary>The tree shape whose instance shape has the given system id, searched among the tree shapes and their children.</summary>
    Public Function findTShapeInScene(ByVal objChildShapes As Object, ByVal lSystemID As Int64) As Object
        If objChildShapes Is Nothing Then Return Nothing
        For i As Integer = 1 To objChildShapes.Count
            Dim objTShape As Object = objChildShapes.Item(i)
            If CLng(objTShape.instanceshape.SystemID) = lSystemID Then Return objTShape
            Dim objFound As Object = findTShapeInScene(objTShape.childshapes, lSystemID)
            If objFound IsNot Nothing Then Return objFound
        Next
        Return Nothing
    End Function

    Private Function findTShapeById(ByVal objChildShapes As Object, ByVal lID As Long) As Object
        If objChildShapes Is Nothing Then Return Nothing
        For i As Integer = 1 To objChildShapes.Count
            Dim objTShape As Object = objChildShapes.Item(i)
            If CLng(objTShape.tsid) = lID Then Return objTShape
            Dim objFound As Object = findTShapeById(objTShape.childshapes, lID)
            If objFound IsNot Nothing Then Return objFound
        Next
        Return Nothing
    End Function

    Private Function findTShapeOfShape(ByVal objChildShapes As Object, ByVal objShape As Object) As Object
        If objChildShapes Is Nothing Then Return Nothing
        For i As Integer = 1 To objChildShapes.Count
            Dim objTShape As Object = objChildShapes.Item(i)
            If IsSameShape(objTShape.instanceshape, objShape) Then Return objTShape
            Dim objFound As Object = findTShapeOfShape(objTShape.childshapes, objShape)
            If objFound IsNot Nothing Then Return objFound
        Next
        Return Nothing
    End Function

    Private Function IsSameShape(ByVal objShape1 As Object, ByVal objShape2 As Object) As Boolean
        If objShape1 Is objShape2 Then Return True
        If objShape1 Is Nothing OrElse objShape2 Is Nothing Then Return False
        Return CLng(objShape1.SystemID) = CLng(objShape2.SystemID)
    End Function

    ' A tree shape has child shapes and an instance shape; a shape has no child shapes.
    Private Function IsTreeShape(ByVal obj As Object) As Boolean
        Try
            Dim objChildren As Object = obj.childshapes
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ' A page has a root shape; a collection of tree shapes has none.
    Private Function IsPage(ByVal obj As Object) As Boolean
        Try
            Dim objRoot As Object = obj.shape
            Return objRoot IsNot Nothing
        Catch ex As Exception
            Return False
        End Try
    End Function

    ' The API application behind an automation application.
    Private Function GetIZBaseApp(ByVal objApplication As Object) As IZBaseApp
        Try
            Return objApplication.ZIronCADApp
        Catch ex As Exception
            Return objApplication.ZInovateApp
        End Try
    End Function

    ' The parent tree shape, or Nothing at the top (the scene root has tsid 0).
    Private Function GetParentTShape(ByVal objTShape As Object) As Object
        Dim objParent As Object
        Try
            objParent = objTShape.parent
        Catch ex As Exception
            Return Nothing
        End Try
        If objParent Is Nothing Then Return Nothing
        If CLng(objParent.tsid) = 0 Then Return Nothing
        Return objParent
    End Function

#End Region

#Region "Selection, suppression and display"

    ''' <summary>Selects the tree shape on its page; bAddToSelection keeps what was selected before.</summary>
    Public Sub SelectTShapeInScene(ByVal objTShape As Object, ByVal bAddToSelection As Boolean)
        If objTShape Is Nothing Then Return
        Dim objPage As Object = objTShape.instanceshape.page
        If Not bAddToSelection Then objPage.ClearSelectedItems()
        objPage.SelectItem(objTShape, EyeSelectActionType.triSelectAdd)
        objPage.updatedisplay()
    End Sub

    ''' <summary>True when the tree shape or one of its parents is suppressed.</summary>
    Public Function IsElementOrParentSuppressed(ByVal objTShape As Object) As Boolean
        Dim objAct As Object = objTShape
        Do While objAct IsNot Nothing
            If objAct.instanceshape.suppressed Then Return True
            objAct = GetParentTShape(objAct)
        Loop
        Return False
    End Function

    ''' <summary>Suppresses or restores the maker's features (shapes marked "JalsarioEng") of the tree shape's part or assembly.</summary>
    Public Sub SetFeaturesSuppressedState(ByVal objTShape As Object, ByVal bState As Boolean)
        If objTShape Is Nothing Then Return
        SetFeaturesSuppressedStateOfShape(objTShape.instanceshape, bState)
        Dim objChildShapes As Object = objTShape.childshapes
        For i As Integer = 1 To objChildShapes.Count
            SetFeaturesSuppressedState(objChildShapes.Item(i), bState)
        Next
    End Sub

    Private Sub SetFeaturesSuppressedStateOfShape(ByVal objShape As Object, ByVal bState As Boolean)
        Dim objHistory As Object = objShape.Components(EyeShapeComponentTypes.triHistory)
        If objHistory.Count = 0 Then Return
        Dim objShapes As Object = objHistory.Item(1).Shapes
        For i As Integer = 1 To objShapes.Count
            Dim objFeature As Object = objShapes.Item(i)
            If IsIShapeAnJalsarioFeatures(objFeature) Then objFeature.suppressed = bState
        Next
    End Sub

    ''' <summary>
    ''' Hides (bHide True) or shows again the tree shape and everything below it, through the
    ''' display flags. With bKeepHardware / bKeepPanels the hardware assemblies / panels keep their flag.
    ''' </summary>
    Public Sub traverseAssemblyForSuppression(ByVal objTShape As Object, ByVal bHide As Boolean, ByVal bKeepHardware As Boolean, ByVal bKeepPanels As Boolean)
        If objTShape Is Nothing Then Return
        Dim objShape As Object = objTShape.instanceshape
        Dim bKeep As Boolean = (bKeepHardware AndAlso IsAssemblyHW(objShape)) OrElse (bKeepPanels AndAlso IsShapeAPanel(objShape))
        If Not bKeep Then objTShape.displayflag = Not bHide
        Dim objChildShapes As Object = objTShape.childshapes
        For i As Integer = 1 To objChildShapes.Count
            traverseAssemblyForSuppression(objChildShapes.Item(i), bHide, bKeepHardware, bKeepPanels)
        Next
    End Sub

    ''' <summary>Ends what the page's interaction was doing: the selection is cleared and the display redrawn.</summary>
    Public Sub ResetInteractor(ByVal objPage As Object)
        objPage.ClearSelectedItems()
        objPage.updatedisplay()
    End Sub

    ''' <summary>Exports an image of the scene as seen now to strFile (JPEG).</summary>
    Public Sub ExportISOImage(ByVal cIZBaseApp As IZBaseApp, ByVal objPage As Object, ByVal strFile As String)
        objPage.update()
        Dim cIZSceneDoc As IZSceneDoc = cIZBaseApp.ActiveDoc
        cIZSceneDoc.ExportImage2(strFile, eZImageFormat.Z_IMAGE_JPG, 1200, 1000, True, Nothing)
    End Sub

#End Region

#Region "Paths and names"

    ''' <summary>The names of the element and its parents, from the top of the scene: "Top\Cabinet\Panel\".</summary>
    Public Function GetIZElementNamePath(ByVal cIZElement As IZElement) As String
        Dim strPath As String = ""
        Dim cAct As IZElement = cIZElement
        Do While cAct IsNot Nothing AndAlso cAct.Type <> eZElementType.Z_ELEMENT_SESSION
            strPath = cAct.Name & "\" & strPath
            cAct = cAct.GetParent
        Loop
        Return strPath
    End Function

    ''' <summary>The names of the shape and its parent shapes from the top, one per line (separated by vbCr).</summary>
    Public Function GetShapePathName(ByVal objShape As Object) As String
        Dim cNames As New List(Of String)
        Dim objTShape As Object = XFormShapeToTreeShape(objShape)
        If objTShape Is Nothing Then Return CStr(objShape.name)
        Do While objTShape IsNot Nothing
            cNames.Insert(0, CStr(objTShape.instanceshape.name))
            objTShape = GetParentTShape(objTShape)
        Loop
        Return String.Join(vbCr, cNames)
    End Function

    ''' <summary>The system names of the shape and its parent shapes from the top, joined by "\".</summary>
    Public Function GetShapePathSystemName(ByVal objShape As Object) As String
        Dim cNames As New List(Of String)
        Dim objTShape As Object = XFormShapeToTreeShape(objShape)
        If objTShape Is Nothing Then Return CStr(objShape.SystemName)
        Do While objTShape IsNot Nothing
            cNames.Insert(0, CStr(objTShape.instanceshape.SystemName))
            objTShape = GetParentTShape(objTShape)
        Loop
        Return String.Join("\", cNames)
    End Function

    ''' <summary>The system ids of the shape and its parent shapes from the top, joined by "\".</summary>
    Public Function GetShapeFullPathSystemID(ByVal objShape As Object) As String
        Dim cIDs As New List(Of String)
        Dim objTShape As Object = XFormShapeToTreeShape(objShape)
        If objTShape Is Nothing Then Return CStr(objShape.SystemID)
        Do While objTShape IsNot Nothing
            cIDs.Insert(0, CStr(objTShape.instanceshape.SystemID))
            objTShape = GetParentTShape(objTShape)
        Loop
        Return String.Join("\", cIDs)
    End Function

#End Region

End Module
