' Part of the Hardware class that links an assembly shape to its position, its editing behavior
' and its associated part. SetPositionParameters copies m_dblLocalX/Y/Z into the assembly's
' parameters component, and SetEditBehaviorToAssembly sends double-click and drop events to the
' add-on identified by CLASS_ID. The part link is an "IDPart" attribute in the "SollaTra"
' attribute set, read and written by a matching pair of methods. XFormLocalToGlobalRotation stores
' an axis and an angle in m_cFacePartRotationVec and m_dFacePartRotationAngle, and
' TransformLocalPosToGlobal reads them, so the rotation it applies is whatever the last call left
' there.
Imports System
Imports System.Math
Imports System.Convert
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports DordaTra
Imports interop.ValvaVik
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree
Imports ICAOCommon
Imports GARDENIAPannello
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports System.Windows.Forms

Partial Public Class Hardware

    ''' <summary>
    ''' Returns False only when m_objAssElements is Nothing; otherwise True. It updates the first
    ''' three parameters of an existing parameters component, or creates the component with new
    ''' PosX, PosY and PosZ parameters.
    ''' </summary>
    Private Function SetPositionParameters() As Boolean
        SetPositionParameters = False
        If m_objAssElements Is Nothing Then
            Exit Function
        End If

        Dim objParametersOfAssembly As Object
        Dim lPrmId As Long

        If m_objAssElements.Components(EyeShapeComponentTypes.triParameters).Count > 0 Then
            objParametersOfAssembly = m_objAssElements.Components(EyeShapeComponentTypes.triParameters).Item(1)

            ' set X parameter
            lPrmId = objParametersOfAssembly.GetParameterAt(1)
            If objParametersOfAssembly.HasParameter(lPrmId) Then
                ' The value is overwritten when the parameter has no expression, or when its notes
                ' are non-empty and do not start with "@". For example, expression "A+1" with
                ' notes "@k" is left alone, with notes "" it is also left alone, and with notes
                ' "k" it is overwritten. VB's And and Or evaluate both sides.
                If (objParametersOfAssembly.ParameterExpression(lPrmId) = "") Or (Len(objParametersOfAssembly.ParameterNotes(lPrmId)) > 0 And Left(objParametersOfAssembly.ParameterNotes(lPrmId), 1) <> "@") Then
                    objParametersOfAssembly.ParameterValue(lPrmId) = m_dblLocalX
                End If
            End If
            ' set Y parameter
            lPrmId = objParametersOfAssembly.GetParameterAt(2)
            If objParametersOfAssembly.HasParameter(lPrmId) Then
                If (objParametersOfAssembly.ParameterExpression(lPrmId) = "") Or (Len(objParametersOfAssembly.ParameterNotes(lPrmId)) > 0 And Left(objParametersOfAssembly.ParameterNotes(lPrmId), 1) <> "@") Then
                    objParametersOfAssembly.ParameterValue(lPrmId) = m_dblLocalY
                End If
            End If
            ' set Z parameter
            lPrmId = objParametersOfAssembly.GetParameterAt(3)
            If objParametersOfAssembly.HasParameter(lPrmId) Then
                If (objParametersOfAssembly.ParameterExpression(lPrmId) = "") Or (Len(objParametersOfAssembly.ParameterNotes(lPrmId)) > 0 And Left(objParametersOfAssembly.ParameterNotes(lPrmId), 1) <> "@") Then
                    objParametersOfAssembly.ParameterValue(lPrmId) = m_dblLocalZ
                End If
            End If
        Else
            ' A new component is created here, and parameters are added in X, Y, Z order to match
            ' positions 1 to 3 read by the other branch.
            objParametersOfAssembly = m_objAssElements.Components(EyeShapeComponentTypes.triParameters).Add

            objParametersOfAssembly.CreateNewParameter(EyeParameterTypes.triParameterTypeLength, "PosX", m_dblLocalX)
            objParametersOfAssembly.CreateNewParameter(EyeParameterTypes.triParameterTypeLength, "PosY", m_dblLocalY)
            objParametersOfAssembly.CreateNewParameter(EyeParameterTypes.triParameterTypeLength, "PosZ", m_dblLocalZ)

        End If

        SetPositionParameters = True
    End Function

    ''' <summary>
    ''' Requires m_objAssElements to be set. The first existing component of each kind is reused, so
    ''' repeated calls do not add duplicates.
    ''' </summary>
    Private Sub SetEditBehaviorToAssembly()
        Dim objBehaviorComponent As Object
        Dim objAddOnComponent As Object

        If m_objAssElements.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            objBehaviorComponent = m_objAssElements.Components(EyeShapeComponentTypes.triUIBehavior).Add
        Else
            objBehaviorComponent = m_objAssElements.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If
        ' Both double-click and drop are set to run the add-on configured below.
        objBehaviorComponent.Variable(EyeBehaviorComponentVariables.triDoubleClickEvent).Value = EyeEventActions.triExecuteAddOn
        objBehaviorComponent.Variable(EyeBehaviorComponentVariables.triDropEvent).Value = EyeEventActions.triExecuteAddOn

        If m_objAssElements.Components(EyeShapeComponentTypes.triAddOn).Count = 0 Then
            objAddOnComponent = m_objAssElements.Components(EyeShapeComponentTypes.triAddOn).Add
        Else
            objAddOnComponent = m_objAssElements.Components(EyeShapeComponentTypes.triAddOn).Item(1)
        End If
        ' The class ID stored here decides which add-on handles the events set above.
        objAddOnComponent.Variable(EyeAddOnComponentVariables.triClassID).Value = CLASS_ID
    End Sub

    Private Function GetIDOfAssociatedPart() As Long
        ' The result stays 0 when the attribute set or attribute is missing, or when any call
        ' fails under On Error Resume Next, so 0 means no linked part.
        GetIDOfAssociatedPart = 0
        'ritorna l'attributo che lega l'assembly al proprio part
        On Error Resume Next

        If Not m_cIZAssElements Is Nothing Then
            Dim objAttributeMgr As IZAttributeMgr
            objAttributeMgr = m_cIZAssElements.AttributeMgr
            Dim objGARDENIAAttributeSet As IZAttributeSet
            objGARDENIAAttributeSet = objAttributeMgr.GetAttributeSet("SollaTra")
            If Not objGARDENIAAttributeSet Is Nothing Then
                Dim objGARDENIAAttribute As IZAttribute
                objGARDENIAAttribute = objGARDENIAAttributeSet.Item("IDPart")
                If Not objGARDENIAAttribute Is Nothing Then
                    ' AttributeValue is converted to Long on assignment; a failed conversion is
                    ' swallowed and leaves 0.
                    GetIDOfAssociatedPart = objGARDENIAAttribute.AttributeValue
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' If the "SollaTra" attribute set is missing, nothing is written and no error is raised.
    ''' </summary>
    Private Sub SetIDOfAssociatedPart(lID As Long)
        'imposta l'attributo che lega l'assembly al proprio part
        On Error Resume Next

        If Not m_cIZAssElements Is Nothing Then
            Dim objAttributeMgr As IZAttributeMgr
            objAttributeMgr = m_cIZAssElements.AttributeMgr
            Dim objGARDENIAAttributeSet As IZAttributeSet
            objGARDENIAAttributeSet = objAttributeMgr.GetAttributeSet("SollaTra")
            If Not objGARDENIAAttributeSet Is Nothing Then
                ' Writes under the same "IDPart" key that GetIDOfAssociatedPart reads, and any
                ' error is ignored.
                Call objGARDENIAAttributeSet.Add("IDPart", lID, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Linear 1-based scan that returns the first child whose instance shape matches both SystemID
    ''' and Type, or Nothing if no child matches or the collection is Nothing. Both conditions are
    ''' evaluated for every child.
    ''' </summary>
    Function findTShapePartInAssembly(pChildShapes As Object, iType As Integer, lSystemID As Long) As Object
        findTShapePartInAssembly = Nothing
        If Not pChildShapes Is Nothing Then
            Dim i As Long
            For i = 1 To pChildShapes.Count
                If pChildShapes.Item(i).InstanceShape.SystemID = lSystemID And pChildShapes.Item(i).InstanceShape.Type = iType Then
                    findTShapePartInAssembly = pChildShapes.Item(i)
                    Exit For
                End If
            Next
        End If
    End Function

    'ROUTINE TRASFORMAZIONI
    ''='transforms create the matrix. By applying to a local point, you get global point, IF THE MATRIX IS CREATED FROM
    ''=LOCAL TO GLOBAL TRANSFORMS.
    ''=IF the start transform is an insert, fetch the inverse (because insert takes from global to local, exactly opposite to what we need)
    Private Function TransformLocalPosToGlobal(ByRef dx As Double, ByRef dy As Double, ByRef dz As Double) As ICMatrix4d
        ' Builds a rotation about the stored face axis and angle, adds the dx, dy, dz translation,
        ' then composes it with the part's sizebox-to-parent transform. The resulting translation
        ' is written back into the ByRef arguments, and the full matrix is returned.
        Dim pMat As ICMatrix4d
        Dim pPartParentTransform As ICMatrix4d
        Dim pPartCurrentShape As ICShape

        pMat = New ICMatrix4d
        pMat.SetRotationAboutArbitraryAxis(m_cFacePartRotationVec, m_dFacePartRotationAngle, True)
        pMat.SetTranslation(dx, dy, dz, False)

        '======================sublevel position====================
        pPartCurrentShape = New ICShape
        ' Requires m_objTShapePart to be set. Its instance shape supplies the parent-level
        ' transform.
        pPartCurrentShape.Shape = m_objTShapePart.instanceshape
        pPartParentTransform = pPartCurrentShape.SizeboxToParentTransform

        Dim dppx As Double, dppy As Double, dppz As Double
        pPartParentTransform.GetTranslation(dppx, dppy, dppz)


        pMat.MultiplySelfByMatrix(pPartParentTransform)
        ' Overwrites the caller's dx, dy, dz with the transformed position.
        pMat.GetTranslation(dx, dy, dz)


        TransformLocalPosToGlobal = pMat
    End Function

    'ruota l'asse originale in asse quello rifuardante la faccia di positioning della part
    Private Sub XFormLocalToGlobalRotation(objShape As Object, drx As Double, dry As Double, drz As Double, drangle As Double)
        Dim cLoc As ICVector4d
        cLoc = New ICVector4d
        cLoc.X = drx
        cLoc.Y = dry
        cLoc.Z = drz
        Dim cMat As ICMatrix4d
        cMat = New ICMatrix4d
        ' The rotation is built from the caller's axis and angle, passing False here where
        ' TransformLocalPosToGlobal passes True.
        cMat.SetRotationAboutArbitraryAxis(cLoc, drangle, False)

        Dim pPartCurrentShape As ICShape
        Dim pPartParentTransform As ICMatrix4d
        '======================sublevel position====================
        pPartCurrentShape = New ICShape
        pPartCurrentShape.Shape = objShape
        pPartParentTransform = pPartCurrentShape.SizeboxToParentTransform

        cMat.MultiplySelfByMatrix(pPartParentTransform)
        ' Writes directly into the shared fields that TransformLocalPosToGlobal uses as its
        ' rotation.
        cMat.GetAxisAndAngle(m_cFacePartRotationVec.X, m_cFacePartRotationVec.Y, m_cFacePartRotationVec.Z, m_dFacePartRotationAngle)
        'QUESTA CHIAMATA RESTITUISCE SOLO ASSE ED ANGOLO, NON CAMBIA LE COORDINATE
    End Sub


    ''' <summary>
    ''' Steps the bar by one and wraps it. With Maximum 10, a value of 9 becomes 10, and the next
    ''' call resets it to 1 rather than to Minimum.
    ''' </summary>
    Private Sub updateProgressBar()
        If Not m_cProgressBar Is Nothing Then
            If m_cProgressBar.Value < m_cProgressBar.Maximum Then
                m_cProgressBar.Value = m_cProgressBar.Value + 1
            Else
                m_cProgressBar.Value = 1
            End If
            m_cProgressBar.Refresh()
            ' Lets the UI repaint and handle pending messages while the calling work continues.
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Sets the suppressed flag on every top-level child of the page's shape, then updates the page
    ''' once after the loop instead of once per child.
    ''' </summary>
    Private Sub SuppressMainAssemblies(bState As Boolean)

        Dim objObj As Object
        Dim i As Integer

        For i = 1 To m_objPage.shape.childshapes.count
            objObj = m_objPage.shape.childshapes(i)
            objObj.instanceshape.suppressed = bState
        Next
        m_objPage.update

    End Sub

End Class
