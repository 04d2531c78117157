' Builds a hardware library tree from folders on disk and changes or replaces hardware shapes in
' the scene. The TARGET_APP compile symbol chooses which CAD interop namespaces are imported, and
' the IC alias supplies the shape, component and variable enum constants. populateTreeLibrary adds
' the fixed root nodes and one empty category node per model subfolder. PopulateNodesCollection
' later fills a category with its subfolders and .ics files, and calls GetHWType to pick each
' file's icon. ChangeHWType and ReplaceHW treat a compound shape as a single part; for any other
' shape they process each child, from the last index down.
#If TARGET_APP = "cx" Then
Imports OKECXLib

#ElseIf TARGET_APP = "progeCAD" Then
Imports GARDENIAProgeCADLib

#Else
Imports Ironcad
Imports GARDENIAIronCADLib

#End If
Imports System.IO
Imports IC = GARDENIAIronCADLib.DordaTra

Partial Public Class dlgHWReplacement
    Inherits System.Windows.Forms.Form

    Private Sub populateTreeLibrary()

        ' Clearing first means each call rebuilds the tree from scratch.
        TreeLibrary.Nodes.Clear()

        Dim nodeRemove As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeLibrary.Nodes.Add("REMOVE_HW", My.Resources.SN_REMOVEHARDWARE)
        nodeRemove.LeftImages.Add(ImageListTree.Images(4))

        Dim nodeMain As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeLibrary.Nodes.Add("MAIN", My.Resources.SN_OIKEMALIB)
        nodeMain.LeftImages.Add(ImageListTree.Images(0))
        nodeMain.Expanded = True

        Dim nodeLib As Infragistics.Win.UltraWinTree.UltraTreeNode = nodeMain.Nodes.Add("LIB_" & My.Resources.SN_LIBHWSTANDARD, My.Resources.SN_LIBHWSTANDARD)
        nodeLib.LeftImages.Add(ImageListTree.Images(1))
        nodeLib.Expanded = True
        ' This Tag is a string, while category nodes carry a DirectoryInfo, which is the Tag type
        ' PopulateNodesCollection reads.
        nodeLib.Tag = "Hardware\"

        Dim strLibFolder As String = Utils.GetLibraryFolder()
        ' Adding a trailing backslash keeps the concatenation valid: a folder X and a folder X\
        ' both yield X\Hardware\Models\.
        If Not strLibFolder.EndsWith("\") Then strLibFolder &= "\"
        Dim strHWFolder As String = strLibFolder & "Hardware\Models\"

        Dim objDirInfo As New DirectoryInfo(strHWFolder)
        Dim arrDirs As DirectoryInfo() = objDirInfo.GetDirectories()
        Dim objDir As DirectoryInfo

        For Each objDir In arrDirs
            Dim nodeCat As Infragistics.Win.UltraWinTree.UltraTreeNode = nodeLib.Nodes.Add("CAT_" & objDir.FullName, objDir.Name)
            nodeCat.Tag = objDir
            nodeCat.LeftImages.Add(ImageListTree.Images(2))
            ' An empty category still shows an expander; PopulateNodesCollection adds its children
            ' later.
            nodeCat.Override.ShowExpansionIndicator = Infragistics.Win.UltraWinTree.ShowExpansionIndicator.Always
        Next

    End Sub

    ''' <summary>
    ''' Category nodes are filled on demand; CAT_ and FILE_ key prefixes plus the full path keep
    ''' folder and file keys separate.
    ''' </summary>
    Private Sub PopulateNodesCollection(ByVal cParentNode As Infragistics.Win.UltraWinTree.UltraTreeNode)

        Try
            Dim nodeNew As Infragistics.Win.UltraWinTree.UltraTreeNode
            Dim objDirInfo As DirectoryInfo = CType(cParentNode.Tag, DirectoryInfo)

            If objDirInfo Is Nothing Then Exit Sub
            ' A node that already has children is left as is, so filling it again adds no
            ' duplicates.
            If cParentNode.HasNodes Then Exit Sub

            Dim arrDirs As DirectoryInfo() = objDirInfo.GetDirectories()
            Dim objDir As DirectoryInfo
            Dim arrFiles As FileInfo()

            For Each objDir In arrDirs
                nodeNew = cParentNode.Nodes.Add("CAT_" & objDir.FullName, objDir.Name)
                nodeNew.Tag = objDir
                nodeNew.Override.NodeAppearance.Image = 2
                nodeNew.Override.ExpandedNodeAppearance.Image = 2
                nodeNew.Override.ShowExpansionIndicator = Infragistics.Win.UltraWinTree.ShowExpansionIndicator.Always
            Next

            ' Only .ics files become leaf nodes; other files in the folder are not listed.
            arrFiles = objDirInfo.GetFiles("*.ics")
            If arrFiles IsNot Nothing Then
                For iPos As Integer = 0 To arrFiles.Length - 1
                    Dim objFile As FileInfo = arrFiles(iPos)
                    nodeNew = cParentNode.Nodes.Add("FILE_" & objFile.FullName, Path.GetFileNameWithoutExtension(objFile.Name))
                    nodeNew.Tag = objFile

                    Dim iImage As Integer = 3
                    ' Icon 3 is the default; a file whose GARDENIAType reads as 1 gets icon 5.
                    If GetHWType(objFile.FullName) = 1 Then iImage = 5

                    nodeNew.Override.NodeAppearance.Image = iImage
                    nodeNew.Override.ExpandedNodeAppearance.Image = iImage
                    nodeNew.Override.ShowExpansionIndicator = Infragistics.Win.UltraWinTree.ShowExpansionIndicator.Never
                Next
            End If

        Catch ex As Exception
            If TypeOf ex Is UnauthorizedAccessException Then
            End If
        End Try

        ' This runs even after an exception, so a node that received any children before the
        ' failure is still expanded.
        If cParentNode.Nodes.Count > 0 Then cParentNode.Expanded = True

    End Sub

    ''' <summary>
    ''' Reads the GARDENIAType custom property through a Dsofile interop assembly loaded by
    ''' reflection, with late-bound calls. It returns 0 when the property is missing or any step
    ''' fails.
    ''' </summary>
    Private Function GetHWType(ByVal strFileName As String) As Integer

        Dim iRet As Integer = 0
        Dim objDSO As Object = Nothing

        Try
            Dim strAppFolder As String = Utils.GetAppFolder()
            If Not strAppFolder.EndsWith("\") Then strAppFolder &= "\"

            Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(strAppFolder & "bin\Interop.Dsofile.dll")
            objDSO = objAssembly.CreateInstance("DSOFile.OleDocumentPropertiesClass")
            objDSO.Open(strFileName, True, 2)

            For Each objProp As Object In objDSO.CustomProperties
                ' Properties whose Type is 0 are skipped, and the first property with a matching
                ' name ends the loop.
                If objProp.Type <> 0 Then
                    If objProp.Name = "GARDENIAType" Then
                        ' Val reads the leading number, so "1" gives 1 and "abc" gives 0; CInt
                        ' then rounds, so "2.6" becomes 3.
                        iRet = CInt(Val(objProp.Value.ToString()))
                        Exit For
                    End If
                End If
            Next

            objDSO.Close()
            objDSO = Nothing

        Catch ex As Exception
            Try
                ' Closes the document after a failure; an error raised while closing is ignored so
                ' the function can still return.
                If objDSO IsNot Nothing Then objDSO.close()
            Catch ex2 As Exception
            End Try
        End Try

        Return iRet

    End Function

    ''' <summary>
    ''' Returns the component result for a compound shape. Otherwise it returns True once the loop
    ''' ends, whatever each child's result was.
    ''' </summary>
    Private Function ChangeHWType(ByVal objTShapeHW As Object, ByVal iNewType As Integer) As Boolean

        Dim bRet As Boolean = False

        Try
            If (objTShapeHW.instanceshape.Type = IC.EyeShapeTypes.triCompoundShape) Then
                bRet = ChangeHWTypeComponent(objTShapeHW, iNewType)
            Else
                ' The child collection is indexed from 1.
                For iPos As Integer = objTShapeHW.childshapes.count To 1 Step -1
                    Dim objHWPart = objTShapeHW.childshapes.item(iPos)
                    ChangeHWTypeComponent(objHWPart, iNewType)
                Next
                bRet = True
            End If

        Catch ex As Exception
            bRet = False
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Reuses the first variable component or adds one when none exists, then writes name slots 1
    ''' and 2 and number slot 9.
    ''' </summary>
    Private Function ChangeHWTypeComponent(ByVal objTShape As Object, ByVal iNewType As Integer) As Boolean

        Dim bRet As Boolean = False

        Try
            Dim objVar As Object

            If objTShape.instanceshape.Components(IC.EyeShapeComponentTypes.triVariable).Count > 0 Then
                objVar = objTShape.instanceshape.Components(IC.EyeShapeComponentTypes.triVariable).Item(1)
            Else
                objVar = objTShape.instanceshape.Components(IC.EyeShapeComponentTypes.triVariable).Add()
            End If

            objVar.Variable(IC.EyeVariableComponentVariables.triName, 1).Value = "HWComponent"
            objVar.Variable(IC.EyeVariableComponentVariables.triName, 2).Value = "2021"
            objVar.Variable(IC.EyeVariableComponentVariables.triNumber, 9).Value = iNewType

            bRet = True

        Catch ex As Exception
            bRet = False
        End Try

        Return bRet

    End Function

    Private Function ReplaceHW(ByVal objTShapeHW As Object, ByVal cHWToReplace As HWToReplace) As Object

        Dim bRet As Object = False

        Try

            ' A missing replacement means removal: the whole instance shape is deleted.
            If (cHWToReplace Is Nothing) Then
                Dim objSceneUtils As New ICAOCommon.SceneUtils
                objSceneUtils.DeleteShape(objTShapeHW.instanceshape)
            Else

                'Eliminiamo la parte da Sostituire
                If My.Computer.FileSystem.FileExists(cHWToReplace.HWFileName) Then


                    If (objTShapeHW.instanceshape.Type = IC.EyeShapeTypes.triCompoundShape) Then
                        bRet = ReplacePart(objTShapeHW, cHWToReplace)
                    Else

                        For iPos As Integer = objTShapeHW.childshapes.count To 1 Step -1

                            Dim objHWPart = objTShapeHW.childshapes.item(iPos)
                            Dim objVarComps = objHWPart.InstanceShape.Components(IC.EyeShapeComponentTypes.triVariable)
                            ' Children without a variable component cannot be matched and are
                            ' skipped.
                            If objVarComps.Count = 0 Then Continue For
                            Dim objVar = objVarComps.Item(1)
                            Dim strFileName As String = objVar.Variable(IC.EyeVariableComponentVariables.triName, 7).Value
                            Dim strHW = Path.GetFileName(strFileName)

                            ' Name slot 7 holds a path, so only its file name is compared;
                            ' HWFileToReplace "Hinge" matches "...\Hinge.ics".
                            If strHW = cHWToReplace.HWFileToReplace & ".ics" Then
                                ReplacePart(objHWPart, cHWToReplace)
                            End If
                        Next


                        ' After the child parts are replaced, the file attribute of the whole
                        ' hardware element is updated.
                        Dim objZHW As interop.ValvaVik.IZElement = Utils.XFormTShapeToIZElement(objTShapeHW)
                        UpdateFileAttributeInHW(objZHW, cHWToReplace)

                        If (GetNumberOfHWConfiguration(objZHW) <= 1) Then
                            ' The name uses the child count after replacement; HWName "Hinge" with
                            ' 3 children becomes "Hinge[3]".
                            objTShapeHW.instanceshape.name = cHWToReplace.HWName & "[" & objTShapeHW.childshapes.count & "]"
                        End If

                        ' Reports True once the loop finishes, whether or not any ReplacePart call
                        ' succeeded.
                        bRet = True
                    End If

                End If
            End If


        Catch ex As Exception
            bRet = False
        End Try

        Return bRet

    End Function

End Class
