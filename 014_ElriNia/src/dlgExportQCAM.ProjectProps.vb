Imports Infragistics.Win.UltraWinTree
Imports System.Windows.Forms
Imports interop.ValvaVik

Partial Public Class dlgExportQCAM
    Inherits System.Windows.Forms.Form

#Region "tree nodes"

    ''' <summary>
    ''' Checked when every child node is checked, unchecked when none is, indeterminate otherwise.
    ''' </summary>
    Private Sub setCheckParentNodeState(ByVal cNode As UltraTreeNode)
        ' Indeterminate children count as neither checked nor unchecked, so a mix such as two
        ' checked and one indeterminate makes the parent indeterminate.
        Dim iChecked As Integer = 0
        Dim iUnchecked As Integer = 0
        Dim iCount As Integer = cNode.Nodes.Count
        ' A leaf keeps its own state. Without this exit, zero checked would equal a count of zero
        ' and every leaf would become checked.
        If iCount = 0 Then Exit Sub

        For i As Integer = 0 To iCount - 1
            Select Case cNode.Nodes.Item(i).CheckedState
                Case CheckState.Checked
                    iChecked += 1
                Case CheckState.Unchecked
                    iUnchecked += 1
            End Select
        Next

        ' With 3 children, 3 checked gives Checked and 3 unchecked gives Unchecked. Any other mix,
        ' such as 2 checked and 1 unchecked, gives Indeterminate.
        If iChecked = iCount Then
            cNode.CheckedState = CheckState.Checked
        ElseIf iUnchecked = iCount Then
            cNode.CheckedState = CheckState.Unchecked
        Else
            cNode.CheckedState = CheckState.Indeterminate
        End If
    End Sub

    ''' <summary>
    ''' The BOM part number of the shape's element, or "" when it has none.
    ''' </summary>
    Private Function GetPartNumber(ByVal objTShape As Object) As String
        Try
            ' Any failure in the conversion or in the casts below ends in the Catch, so the caller
            ' gets "" rather than an exception.
            Dim cIZElement As IZElement = JalsarioMain.Utils.XFormTShapeToIZElement(objTShape)
            ' Assemblies and parts expose BOMPartNumber through different interfaces, so the
            ' element type decides which cast is used.
            If cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                Return CType(cIZElement, IZAssembly).BOMPartNumber
            End If
            ' Every non-assembly element is cast to IZPart. If it is not one, the cast throws and
            ' the result is "".
            Return CType(cIZElement, IZPart).BOMPartNumber
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' An element is evaluated (listed as checked) unless it is marked as not included in the BOM.
    ''' </summary>
    Private Function IsElementToBeEvaluate(ByVal objTShape As Object) As Boolean
        ' This uses the same assembly-or-part split as GetPartNumber, reading IncludedInBOM
        ' instead.
        Try
            Dim cIZElement As IZElement = JalsarioMain.Utils.XFormTShapeToIZElement(objTShape)
            If cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                Return CType(cIZElement, IZAssembly).IncludedInBOM
            End If
            Return CType(cIZElement, IZPart).IncludedInBOM
        Catch ex As Exception
            ' A shape that cannot be read as an element counts as evaluated, so it is listed as
            ' checked.
            Return True
        End Try
    End Function

#End Region

#Region "export options"

    Private Sub ToggleEraseFolder_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ToggleEraseFolder.CheckedChanged
        ' Each option is written through Utils as soon as its control changes. No separate save
        ' step is needed.
        JalsarioMain.Utils.SetQCAMEraseFolderBeforeToExport(Me.ToggleEraseFolder.Checked)
    End Sub

    Private Sub ToggleFileAsPartNumber_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ToggleFileAsPartNumber.CheckedChanged
        JalsarioMain.Utils.SetQCAMFileNameAsCodePart(Me.ToggleFileAsPartNumber.Checked)
    End Sub

    Private Sub ComboExportMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboExportMode.SelectedIndexChanged
        ' The combo's position is stored, not its text, so the order of its items fixes the stored
        ' value.
        JalsarioMain.Utils.SetQCAMExportStructureFolder(Me.ComboExportMode.SelectedIndex)
    End Sub

    Private Sub txtDir_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtDir.Validated
        ' Validated fires only when focus leaves the box and validation passes. Text still being
        ' typed is not stored yet.
        JalsarioMain.Utils.SetQCAMExportFolder(Me.txtDir.Text)
    End Sub

    Private Sub txtDirImg_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtDirImg.Validated
        ' This works the same as the export folder box, for the image folder.
        JalsarioMain.Utils.SetQCAMExportImageFolder(Me.txtDirImg.Text)
    End Sub

#End Region

#Region "project properties"

    ''' <summary>
    ''' Fills the project boxes from the document's GARDENIA custom properties.
    ''' </summary>
    Private Sub populateTabPrjProps()
        ' Any exception stops the filling without a message. Boxes filled before it keep their new
        ' text, and the rest keep what they had.
        Try
            Dim cIZDoc As IZDoc = m_cIZSceneDoc
            Dim cPropertiesMgr As IZCustomDocPropertiesMgr = cIZDoc.CustomDocPropertiesMgr
            ' Property indexes run from 1 through PropertyCount inclusive.
            For iIndex As Integer = 1 To cPropertiesMgr.PropertyCount
                Dim strName As String = cPropertiesMgr.GetPropertyNameAtIndex(iIndex)
                ' Properties with other names are ignored. A box whose property is absent keeps
                ' its current text.
                Select Case strName
                    Case "GARDENIATitle"
                        ' Each property value is read back by name after its name is found at an
                        ' index.
                        txtTitle.Text = cPropertiesMgr.Item(strName)
                    Case "GARDENIAProject"
                        txtProject.Text = cPropertiesMgr.Item(strName)
                    Case "GARDENIARevision"
                        txtRevision.Text = cPropertiesMgr.Item(strName)
                    Case "GARDENIAVersion"
                        txtVersion.Text = cPropertiesMgr.Item(strName)
                    Case "GARDENIAAuthor"
                        txtAuthor.Text = cPropertiesMgr.Item(strName)
                    Case "GARDENIAState"
                        txtState.Text = cPropertiesMgr.Item(strName)
                    Case "GARDENIADescription"
                        txtPrjDescription.Text = cPropertiesMgr.Item(strName)
                    Case "GARDENIADate"
                        txtDate.Text = cPropertiesMgr.Item(strName)
                    Case "GARDENIACodeProduction"
                        txtCodeProduction.Text = cPropertiesMgr.Item(strName)
                    Case "GARDENIACodeClient"
                        txtCodeClient.Text = cPropertiesMgr.Item(strName)
                    Case "GARDENIAClient"
                        txtClient.Text = cPropertiesMgr.Item(strName)
                End Select
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each project box writes its document property; an empty box is stored as a single space.
    ''' </summary>
    Private Sub SetDocProperty(ByVal strName As String, ByVal strValue As String)
        ' There is no Try here, so a failure from the property manager reaches the Validated
        ' handler that called this.
        Dim cIZDoc As IZDoc = m_cIZSceneDoc
        Dim cPropertiesMgr As IZCustomDocPropertiesMgr = cIZDoc.CustomDocPropertiesMgr

        ' In VB, a Nothing string also equals "", so both are stored as " ". populateTabPrjProps
        ' later reads that single space back into the box.
        If strValue = "" Then
            cPropertiesMgr.Item(strName) = " "
        Else
            cPropertiesMgr.Item(strName) = strValue
        End If
    End Sub

    Private Sub txtTitle_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtTitle.Validated
        ' Each handler's property name must match the name in populateTabPrjProps for the value to
        ' round-trip.
        SetDocProperty("GARDENIATitle", txtTitle.Text)
    End Sub

    Private Sub txtProject_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtProject.Validated
        SetDocProperty("GARDENIAProject", txtProject.Text)
    End Sub

    Private Sub txtRevision_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtRevision.Validated
        SetDocProperty("GARDENIARevision", txtRevision.Text)
    End Sub

    Private Sub txtVersion_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtVersion.Validated
        SetDocProperty("GARDENIAVersion", txtVersion.Text)
    End Sub

    Private Sub txtAuthor_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtAuthor.Validated
        SetDocProperty("GARDENIAAuthor", txtAuthor.Text)
    End Sub

    Private Sub txtState_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtState.Validated
        SetDocProperty("GARDENIAState", txtState.Text)
    End Sub

    Private Sub txtPrjDescription_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtPrjDescription.Validated
        ' The description box maps to GARDENIADescription, not a name built from the control's
        ' name.
        SetDocProperty("GARDENIADescription", txtPrjDescription.Text)
    End Sub

    Private Sub txtDate_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtDate.Validated
        SetDocProperty("GARDENIADate", txtDate.Text)
    End Sub

    Private Sub txtCodeProduction_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtCodeProduction.Validated
        SetDocProperty("GARDENIACodeProduction", txtCodeProduction.Text)
    End Sub

    Private Sub txtCodeClient_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtCodeClient.Validated
        SetDocProperty("GARDENIACodeClient", txtCodeClient.Text)
    End Sub

    Private Sub txtClient_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtClient.Validated
        ' This is the last of the eleven boxes. Each box has one handler and one property,
        ' matching the eleven cases read in populateTabPrjProps.
        SetDocProperty("GARDENIAClient", txtClient.Text)
    End Sub

#End Region

End Class
