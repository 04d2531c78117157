' Fills three hardware-replacement trees (components, types and reload) from shape objects, and
' finds a hardware file by name in the library tree. AddToTreeView reads an identifier, a relative
' path, a revision and a number from a shape's first variable component. In each tree it then
' makes sure a group node exists, keyed by identifier and number, under the cosmetic root when the
' number is 1 or the structured root otherwise. It adds an instance child beneath that group and
' adds the element count to the group's Num cell. SearchHWByName walks the visible nodes of
' TreeLibrary and uses the recursive SearchHWInNodes to find and select the first matching file
' node.
Imports CADAux.CADInterface
Imports CADAux.OikContext
Imports DordaTra
Imports DordaTra.EyeShapeComponentTypes
Imports DordaTra.EyeVariableComponentVariables
Imports System.IO

Partial Public Class dlgHWReplacement
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Called once per hardware shape. With iType 0 the shape is a library item: its instance node
    ''' stands for the parent shape and is created only once per parent. Any other iType adds a new
    ''' instance node for the shape itself on every call. In every tree, iNumOfElements is added to
    ''' the group counter whether or not an instance node was created.
    ''' </summary>
    Private Sub AddToTreeView(ByVal objTHWShape As Object, ByVal iNumOfElements As Integer, ByVal iType As Integer)
        ' The outer Try only guards the reads before the three sections. Each section has its own
        ' Try, so a failure while filling one tree still lets the other trees be filled, and every
        ' failure is swallowed without a message.
        Try
            ' iType 0 = LIBRARY
            ' iType 1 = INT FILE
            Dim tCompVar As Object = objTHWShape.InstanceShape.Components(triVariable).Item(1)
            ' The full identifier from variable 7 is part of every group key, so two shapes share
            ' a group only when both identifier and number match.
            Dim strId As String = tCompVar.Variable(triName, 7).Value
            Dim strRelativePath As String = tCompVar.Variable(triName, 8).Value
            ' The display name drops folder and extension, e.g. "lib\bolt.abc" gives "bolt". It is
            ' part of the library instance keys, so equal file names under one parent collapse
            ' into one node.
            Dim strFileComponent As String = Path.GetFileNameWithoutExtension(strId)

            ' Val reads only the leading numeric part and gives 0 for non-numeric text, so a
            ' missing or malformed revision takes the older branch. For example, "2021.3" gives
            ' 2021.
            Dim iRevision As Integer = CInt(Val(tCompVar.Variable(triName, 2).Value))
            ' Number picks the branch in every section below: 1 puts entries under the cosmetic
            ' roots, and any other value, including this default 0, puts them under the structured
            ' roots.
            Dim Number As Integer = 0
            ' From revision 2021 on, the number is read from variable 9 of the shape itself.
            ' Earlier shapes carry it in variable 1 of the parent's first variable component.
            If iRevision >= 2021 Then
                Number = tCompVar.Variable(triNumber, 9).Value
            Else
                'Imposto a Structured
                Dim cShapeParent = objTHWShape.parent
                ' If the parent or its variable cannot be read, the exception is ignored and
                ' Number stays 0, which places the shape in the structured groups.
                Try
                    Number = cShapeParent.instanceshape.Components(triVariable).item(1).Variable(triNumber, 1).Value
                Catch ex As Exception
                End Try
            End If

            '**************************************************************************
            'treeview con albero raggruppato solo per modello, senza tipizzazione SUP/HUS
            'rimozione del livello INT

            '1) Componenti

            'primo check solo per riduzione casistiche possibili (np performance issue)
            Try
                ' The group key is identifier, underscore, number, e.g. "ABC_1". Looking it up
                ' across the whole tree lets later shapes with the same pair reuse the group made
                ' by the first one.
                Dim exNode As Infragistics.Win.UltraWinTree.UltraTreeNode = Nothing
                exNode = TreeHWComp.GetNodeByKey(strId & "_" & Number)

                If Number = 1 Then
                    ' hardware generico
                    If exNode Is Nothing Then
                        ' A new group starts with Num "0" and Parent set to the "all" label. Its
                        ' count grows only through the increment at the end of this section.
                        exNode = m_cNodeHWCompCosmetic.Nodes.Add(strId & "_" & Number)
                        exNode.Cells("Element").Value = strFileComponent
                        ' The relative path is kept in the Tag of the Element cell rather than
                        ' shown.
                        exNode.Cells("Element").Tag = strRelativePath
                        exNode.Cells("PreviewSource").Value = ""
                        exNode.Cells("PreviewReplace").Value = ""
                        exNode.Cells("Num").Value = "0"
                        exNode.Cells("Parent").Value = My.Resources.SN_ALL
                        exNode.Cells("Element").Appearance.Image = My.Resources.HWL_object1
                    End If
                Else
                    If (exNode Is Nothing) Then
                        ' hardware generico
                        exNode = m_cNodeHWCompStructured.Nodes.Add(strId & "_" & Number)
                        exNode.Cells("Element").Value = strFileComponent
                        exNode.Cells("Element").Tag = strRelativePath
                        exNode.Cells("PreviewSource").Value = ""
                        exNode.Cells("PreviewReplace").Value = ""
                        exNode.Cells("Num").Value = "0"
                        exNode.Cells("Parent").Value = My.Resources.SN_ALL
                        ' Structured groups and children get the HWL_object icon and cosmetic ones
                        ' HWL_object1; the same choice is repeated for every node below.
                        exNode.Cells("Element").Appearance.Image = My.Resources.HWL_object
                    End If
                End If

                Dim nodeInst As Infragistics.Win.UltraWinTree.UltraTreeNode = Nothing
                Dim Num As Integer

                ' Library case: the key joins the parent's tsId, the file name and the number, and
                ' is looked up tree-wide. Several children of one parent therefore produce a
                ' single instance node.
                If (iType = 0) Then
                    ' file delle librerie
                    nodeInst = TreeHWComp.GetNodeByKey(objTHWShape.parent.tsId.ToString & "_" & strFileComponent & "_" & Number)
                    ' The node is built only when its key is new. An existing node keeps its
                    ' cells, including Num, unchanged.
                    If nodeInst Is Nothing Then
                        nodeInst = exNode.Nodes.Add(objTHWShape.parent.tsId.ToString & "_" & strFileComponent & "_" & Number)
                        ' hardware generico da progetto
                        nodeInst.Cells("Element").Value = strFileComponent
                        nodeInst.Cells("Element").Tag = strRelativePath

                        ' percorso
                        Dim strPath As String = Utils.GetShapePathName(objTHWShape.parent.parent.instanceshape)
                        ' The path text separates levels with carriage returns; replacing them
                        ' with backslashes shows the location as one path, e.g. "Asm" CR "Sub"
                        ' becomes "Asm\Sub". For library items the path starts at the grandparent,
                        ' because the parent itself is the listed item.
                        strPath = strPath.Replace(vbCr, "\")
                        nodeInst.Cells("Parent").Value = strPath
                        ' The Tag holds the shape the node represents, here the parent rather than
                        ' the child passed in.
                        nodeInst.Tag = objTHWShape.parent
                        ' Num is the parent's child shape count taken at creation, not
                        ' iNumOfElements.
                        nodeInst.Cells("Num").Value = objTHWShape.parent.childshapes.count

                        If Number = 1 Then
                            ' hardware generico
                            nodeInst.Cells("Element").Appearance.Image = My.Resources.HWL_object1
                        Else
                            nodeInst.Cells("Element").Appearance.Image = My.Resources.HWL_object
                        End If
                    End If
                Else
                    ' file da progetto generico
                    nodeInst = exNode.Nodes.Add(objTHWShape.tsId.ToString & "_" & strFileComponent & "_" & Number)
                    ' Project-file case: no lookup is made before Add, so each call adds a node
                    ' keyed by the shape's own tsId. The Element cell shows the full identifier,
                    ' not the trimmed file name used for library nodes.
                    nodeInst.Cells("Element").Value = strId
                    ' percorso
                    Dim strPath As String = Utils.GetShapePathName(objTHWShape.parent.instanceshape)
                    strPath = strPath.Replace(vbCr, "\")
                    nodeInst.Cells("Parent").Value = strPath
                    ' Tag is the shape itself and Num is the count given by the caller.
                    nodeInst.Tag = objTHWShape
                    nodeInst.Cells("Num").Value = iNumOfElements

                    If Number = 1 Then
                        ' hardware generico
                        nodeInst.Cells("Element").Appearance.Image = My.Resources.HWL_object1
                    Else
                        nodeInst.Cells("Element").Appearance.Image = My.Resources.HWL_object
                    End If
                End If

                'incrementa numero elementi correntelizzazione
                Num = Val(exNode.Cells("Num").Text)
                ' Num is read back through Text with Val, so a blank or non-numeric cell counts as
                ' 0; e.g. calls with 3 and then 2 elements for the same group leave 5. This runs
                ' after the child code, so an exception while adding the child skips the
                ' increment.
                exNode.Cells("Num").Value = Num + iNumOfElements


            Catch ex As Exception
            End Try


            '2) Tipi

            Try
                ' Type tree: same grouping and keys as the components tree, with the type label
                ' kept in both TypeSource and TypeNew.
                Dim tHWType = TreeHWType.GetNodeByKey(strId & "_" & Number)
                ' The structural label is the default; number 1 switches it to the cosmetic label
                ' below.
                Dim sType As String = My.Resources.SN_HWTYPE_STRUCTURAL

                If Number = 1 Then
                    sType = My.Resources.SN_HWTYPE_COSMETIC
                    ' Cosmetic
                    If (tHWType Is Nothing) Then
                        ' hardware generico
                        tHWType = m_cNodeHWTypeCosmetic.Nodes.Add(strId & "_" & Number)
                        tHWType.Cells("Element").Value = strFileComponent
                        tHWType.Cells("Element").Tag = strRelativePath
                        tHWType.Cells("TypeSource").Value = sType
                        ' TypeSource and TypeNew receive the same label and the same number in
                        ' their Tags, so both columns start out equal.
                        tHWType.Cells("TypeSource").Tag = Number
                        tHWType.Cells("TypeNew").Value = sType
                        tHWType.Cells("TypeNew").Tag = Number
                        ' impostazione di testo vuoto all'anteprima
                        tHWType.Cells("PreviewSource").Value = ""

                        tHWType.Cells("Num").Value = "0"

                        ' percorso
                        tHWType.Cells("Parent").Value = My.Resources.SN_ALL
                        ' sostituzione icone
                        tHWType.Cells("TypeSource").Appearance.Image = My.Resources.HWL_object1
                    End If
                Else
                    ' Structured
                    If (tHWType Is Nothing) Then
                        ' hardware generico
                        tHWType = m_cNodeHWTypeStructured.Nodes.Add(strId & "_" & Number)
                        tHWType.Cells("Element").Value = strFileComponent
                        tHWType.Cells("Element").Tag = strRelativePath
                        tHWType.Cells("TypeSource").Value = sType
                        tHWType.Cells("TypeSource").Tag = Number
                        tHWType.Cells("TypeNew").Value = sType
                        tHWType.Cells("TypeNew").Tag = Number
                        ' impostazione di testo vuoto all'anteprima
                        tHWType.Cells("PreviewSource").Value = ""

                        tHWType.Cells("Num").Value = "0"

                        ' percorso
                        tHWType.Cells("Parent").Value = My.Resources.SN_ALL
                        ' sostituzione icone
                        tHWType.Cells("TypeSource").Appearance.Image = My.Resources.HWL_object
                    End If
                End If

                ' figlio (libreria o progetto)
                Dim nodeInst As Infragistics.Win.UltraWinTree.UltraTreeNode = Nothing

                Dim Num As Integer
                If (iType = 0) Then
                    ' file delle librerie
                    nodeInst = TreeHWType.GetNodeByKey(objTHWShape.parent.tsId.ToString & "_" & strFileComponent & "_" & Number)
                    If nodeInst Is Nothing Then
                        ' Same key format as the library child in the components tree, and again
                        ' created only once per parent, with the parent as Tag and its child count
                        ' as Num.
                        nodeInst = tHWType.Nodes.Add(objTHWShape.parent.tsId.ToString & "_" & strFileComponent & "_" & Number)
                        ' hardware generico da progetto
                        nodeInst.Cells("TypeSource").Value = sType
                        nodeInst.Cells("TypeSource").Tag = Number
                        nodeInst.Cells("Element").Value = strFileComponent
                        nodeInst.Cells("Element").Tag = strRelativePath
                        ' percorso
                        Dim strPath As String = Utils.GetShapePathName(objTHWShape.parent.parent.instanceshape)
                        strPath = strPath.Replace(vbCr, "\")
                        nodeInst.Cells("Parent").Value = strPath
                        nodeInst.Tag = objTHWShape.parent
                        nodeInst.Cells("Num").Value = objTHWShape.parent.childshapes.count

                        If Number = 1 Then
                            ' hardware generico, da progetto
                            nodeInst.Cells("TypeSource").Appearance.Image = My.Resources.HWL_object1
                        Else
                            nodeInst.Cells("TypeSource").Appearance.Image = My.Resources.HWL_object
                        End If
                    End If
                Else
                    ' file da progetto generico
                    nodeInst = tHWType.Nodes.Add(objTHWShape.tsId.ToString & "_" & Number)
                    ' Here the project-file key is tsId plus number only, without the file name
                    ' used in the components tree. Element shows the full identifier, and
                    ' TypeSource gets only the icon, no text.
                    nodeInst.Cells("Element").Value = strId
                    ' percorso
                    Dim strPath As String = Utils.GetShapePathName(objTHWShape.parent.instanceshape)
                    strPath = strPath.Replace(vbCr, "\")
                    nodeInst.Cells("Parent").Value = strPath
                    nodeInst.Tag = objTHWShape
                    nodeInst.Cells("Num").Value = iNumOfElements

                    If Number = 1 Then
                        ' hardware generico, da progetto
                        nodeInst.Cells("TypeSource").Appearance.Image = My.Resources.HWL_object1
                    Else
                        nodeInst.Cells("TypeSource").Appearance.Image = My.Resources.HWL_object
                    End If
                End If

                'incrementa numero elementi specifici
                Num = Val(tHWType.Cells("Num").Text)
                ' Same accumulation as in the components tree, applied to the type group.
                tHWType.Cells("Num").Value = Num + iNumOfElements

            Catch ex As Exception
            End Try


            '3) Reload

            ' iType 0 = LIBRARY
            ' iType 1 = INT FILE
            Try
                ' Reload tree: the same groups and children again. Every new group and child
                ' starts with its Reload cell False.
                Dim tHWReload = TreeHWReload.GetNodeByKey(strId & "_" & Number)
                Dim sType As String = My.Resources.SN_HWTYPE_STRUCTURAL

                If Number = 1 Then
                    sType = My.Resources.SN_HWTYPE_COSMETIC
                    ' Cosmetic
                    If (tHWReload Is Nothing) Then
                        ' hardware generico
                        tHWReload = m_cNodeHWReloadCosmetic.Nodes.Add(strId & "_" & Number)
                        tHWReload.Cells("Element").Value = strFileComponent
                        tHWReload.Cells("Element").Tag = strRelativePath
                        tHWReload.Cells("Reload").Value = False
                        tHWReload.Cells("PreviewSource").Value = "" ' impostazione di testo vuoto all'anteprima

                        tHWReload.Cells("Num").Value = "0"

                        ' percorso
                        tHWReload.Cells("Parent").Value = My.Resources.SN_ALL
                        ' sostituzione icone
                        tHWReload.Cells("Element").Appearance.Image = My.Resources.HWL_object1
                    End If
                Else
                    ' Structured
                    If (tHWReload Is Nothing) Then
                        ' hardware generico
                        tHWReload = m_cNodeHWReloadStructured.Nodes.Add(strId & "_" & Number)
                        tHWReload.Cells("Element").Value = strFileComponent
                        tHWReload.Cells("Element").Tag = strRelativePath
                        tHWReload.Cells("Reload").Value = False
                        tHWReload.Cells("PreviewSource").Value = "" ' impostazione di testo vuoto all'anteprima

                        tHWReload.Cells("Num").Value = "0"

                        ' percorso
                        tHWReload.Cells("Parent").Value = My.Resources.SN_ALL
                        ' sostituzione icone
                        tHWReload.Cells("Element").Appearance.Image = My.Resources.HWL_object
                    End If
                End If

                ' figlio (libreria o progetto)
                Dim nodeInst As Infragistics.Win.UltraWinTree.UltraTreeNode = Nothing

                Dim Num As Integer
                If (iType = 0) Then
                    ' file delle librerie
                    nodeInst = TreeHWReload.GetNodeByKey(objTHWShape.parent.tsId.ToString & "_" & strFileComponent & "_" & Number)
                    If nodeInst Is Nothing Then
                        nodeInst = tHWReload.Nodes.Add(objTHWShape.parent.tsId.ToString & "_" & strFileComponent & "_" & Number)
                        ' hardware generico da progetto
                        nodeInst.Cells("Element").Value = strFileComponent
                        nodeInst.Cells("Element").Tag = strRelativePath
                        nodeInst.Cells("Reload").Value = False

                        ' percorso
                        Dim strPath As String = Utils.GetShapePathName(objTHWShape.parent.parent.instanceshape)
                        strPath = strPath.Replace(vbCr, "\")
                        nodeInst.Cells("Parent").Value = strPath
                        nodeInst.Tag = objTHWShape.parent
                        nodeInst.Cells("Num").Value = objTHWShape.parent.childshapes.count

                        If Number = 1 Then
                            nodeInst.Cells("Element").Appearance.Image = My.Resources.HWL_object1
                        Else
                            nodeInst.Cells("Element").Appearance.Image = My.Resources.HWL_object
                        End If
                    End If
                Else
                    ' file da progetto generico
                    nodeInst = tHWReload.Nodes.Add(objTHWShape.tsId.ToString & "_" & Number)
                    ' As in the type tree, the project-file key is tsId plus number, and a new
                    ' node is added on every call.
                    nodeInst.Cells("Element").Value = strId

                    nodeInst.Cells("Reload").Value = False

                    ' percorso
                    Dim strPath As String = Utils.GetShapePathName(objTHWShape.parent.instanceshape)
                    strPath = strPath.Replace(vbCr, "\")
                    nodeInst.Cells("Parent").Value = strPath
                    nodeInst.Tag = objTHWShape
                    nodeInst.Cells("Num").Value = iNumOfElements

                    If Number = 1 Then
                        ' hardware generico, da progetto
                        nodeInst.Cells("Element").Appearance.Image = My.Resources.HWL_object1
                    Else
                        nodeInst.Cells("Element").Appearance.Image = My.Resources.HWL_object
                    End If
                End If

                'incrementa numero elementi specifici
                Num = Val(tHWReload.Cells("Num").Text)
                ' Adds iNumOfElements to the reload group's count, read back the same way as in
                ' the other trees.
                tHWReload.Cells("Num").Value = Num + iNumOfElements

            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns True and selects the first node whose text equals strHWName and whose key starts
    ''' with "FILE_". It returns False when nothing matches or an exception is raised.
    ''' </summary>
    Private Function SearchHWByName(ByVal strHWName As String) As Boolean

        ' False stays the result on every path except a match, including the exception caught
        ' below.
        SearchHWByName = False

        Try

            ' On an empty tree Nodes(0) raises, and the catch leaves the result False.
            Dim cNodeTypeRoot As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeLibrary.Nodes(0)

            ' in caso ci siano librerie aggiunte (e non presenti al boot) lo 
            ' 0 non viene tenuto in considerazione, ma bisogna ciclare i figli del root
            ' che puo' essere il nodo generico su cml ci sono solo le librerie
            If Not cNodeTypeRoot Is Nothing Then
                ' The walk starts at the first root but advances before searching, so that root's
                ' own text is never compared. Nodes after it are reached in visible order.
                Dim cNodeChildNext As Infragistics.Win.UltraWinTree.UltraTreeNode = cNodeTypeRoot

                Do
                    ' itera sui suoi figli searchHWItem
                    cNodeChildNext = cNodeChildNext.NextVisibleNode
                    ' NextVisibleNode gives Nothing after the last visible node, which also ends
                    ' the loop.
                    If Not cNodeChildNext Is Nothing Then
                        ' Each visible node is searched together with all its descendants,
                        ' including collapsed ones that the visible walk itself does not reach.
                        Dim cNode = SearchHWInNodes(cNodeChildNext, strHWName)
                        If Not cNode Is Nothing Then
                            cNode.BringIntoView()

                            ' The old selection is cleared so the found node ends up as the only
                            ' selected one.
                            If Not TreeLibrary.SelectedNodes Is Nothing Then
                                TreeLibrary.SelectedNodes.Clear()
                            End If

                            cNode.Selected = True

                            ' Stops at the first match; nodes later in visible order are not
                            ' searched.
                            Return True
                        End If
                    End If

                Loop While Not cNodeChildNext Is Nothing
            End If

        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Depth-first pre-order search: the node itself is checked first, then each child subtree in
    ''' order, and the first match is returned. Nothing means this subtree has no match.
    ''' </summary>
    Private Function SearchHWInNodes(ByVal cNode As Infragistics.Win.UltraWinTree.UltraTreeNode, ByVal strHWName As String) As Infragistics.Win.UltraWinTree.UltraTreeNode

        SearchHWInNodes = Nothing
        ' An exception inside this subtree returns Nothing for it, so the caller goes on to the
        ' next node.
        Try
            ' And does not short-circuit, so both conditions are evaluated. A match needs exactly
            ' the given text and a key with the "FILE_" prefix, so non-file nodes with the same
            ' text are passed over.
            If cNode.Text = strHWName And cNode.Key.StartsWith("FILE_") Then Return cNode

            If cNode.Nodes.Count > 0 Then
                Dim subItem As Infragistics.Win.UltraWinTree.UltraTreeNode

                For Each subItem In cNode.Nodes
                    ' The recursive result is stored in the function's return variable. A
                    ' non-Nothing value ends the search at once; otherwise the loop goes on and
                    ' leaves Nothing if no child matches.
                    SearchHWInNodes = SearchHWInNodes(subItem, strHWName)
                    If Not SearchHWInNodes Is Nothing Then Exit Function
                Next
            End If
        Catch ex As Exception
        End Try

    End Function

End Class
