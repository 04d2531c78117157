' Imports a drawer body assembly from the library into an existing drawer assembly and binds its
' size box to the drawer's Alt, Larg and Prof parameters. It also collects the hardware parts
' linked to a part through numbered variables. ImportBodyDrawer does the import and calls
' GetFixedDimensions and SetFixedDimensions to carry the lock flags from the imported size box
' onto the drawer. GetHWAssociatedToPart reads codes from the part's variable component and looks
' up matching sibling parts in the parent assembly.
Imports interop.ValvaVik
Imports DordaTra

Partial Public Class Hardware
    '************************
    ' variabli per IronCAD
    '************************

    ' variabli globali


#Region "12-11-2021 - MODIFICHE PER BODY_DRAWERS"

    ''' <summary>
    ''' Returns the TShape wrapper of the imported child, not its InstanceShape. The size box is
    ''' configured through that InstanceShape.
    ''' </summary>
    Private Function ImportBodyDrawer(objAssDrawer As Object, strDrawerName As String) As Object

        Dim objSizeBox As Object

        Dim obj As Object

        Dim objAssToAdd As IZAssembly


        Dim i As Integer

        Dim strFolderDrawer As String
        Dim strAss As String


        Dim strAlt As String = ""
        Dim strLarg As String = ""
        Dim strProf As String = ""

        Dim lX As Double
        Dim lY As Double
        Dim lZ As Double

        ' The drawer's current sizes are saved before the import so they can be written back after
        ' the child's parameters are frozen. An empty string means the parameter was not found or
        ' was blank, and it is then not restored.
        ParamUtils.GetParamInShape(objAssDrawer, "Alt", 0, strAlt)
        ParamUtils.GetParamInShape(objAssDrawer, "Larg", 0, strLarg)
        ParamUtils.GetParamInShape(objAssDrawer, "Prof", 0, strProf)

        objAssToAdd = Utils.XformShapeToIZElement(objAssDrawer)


        strFolderDrawer = Utils.GetLibraryFolder()
        ' Adds the trailing backslash only when it is missing, so the folder join never doubles
        ' it.
        If (Not strFolderDrawer.EndsWith("\")) Then
            strFolderDrawer = strFolderDrawer & "\"

        End If

        strFolderDrawer = strFolderDrawer & "Drawers\Bodies\"

        ' For example, a drawer named B1 with library folder C:\Lib resolves to
        ' C:\Lib\Drawers\Bodies\B1.ics.
        strAss = strFolderDrawer & strDrawerName & ".ics"

        ' # 0008 07/12/2021
        ' eseguo l'inserimento della body all'interno dell'assembly, senza popup e sounds...
        Dim appSetups As IZBaseAppSetups
        appSetups = m_cIZBaseApp
        ' Silent mode is switched on before AddChildFromExternalFile and is not reset in this
        ' method.
        appSetups.SilentMode = True


        Dim objChildAss As IZElement

        objChildAss = objAssToAdd.AddChildFromExternalFile(strAss, False)

        ' converto in Tshape l'assembly del dreawer
        obj = Utils.XformIZElementToTShape(objAssDrawer.application.activepage, objChildAss)
        objSizeBox = obj.InstanceShape

        ' Places the imported body at the origin of the drawer assembly.
        Utils.SetShapePosition(objSizeBox, 0, 0, 0)


        Try

            Dim wndDoc As IZDoc

            ' Importing can leave the source file open as a document. It is marked unmodified
            ' before closing so no save prompt appears, and any failure is ignored.
            wndDoc = CObj(objAssToAdd).Application.GetOpenDocByName(strAss)

            If wndDoc Is Nothing Then
            Else
                wndDoc.SetModifiedFlag(False)
                wndDoc.Close2(True)
            End If

        Catch ex As Exception
            ' nothing
        End Try

        ' rimuovo spigoli accoppiamento
        Try
            Dim objConnectMgr As IZConnectorMgr
            objConnectMgr = objChildAss
            If objConnectMgr.GetConnectorsCount > 0 Then
                ' Counts down but always removes index 0, so each pass drops the current first
                ' connector until all are gone.
                For n As Integer = objConnectMgr.GetConnectorsCount - 1 To 0 Step -1
                    objConnectMgr.RemoveConnectorByIndex(0)
                Next n
            End If
        Catch ex As Exception
            ' nothing
        End Try



        ' disabilito il comportamento BEHAVIOUR 
        If objSizeBox.Components(EyeShapeComponentTypes.triUIBehavior).Count > 0 Then
            Dim objTrnBehaviorObj
            ' Only the first behavior component is removed; any others stay.
            objTrnBehaviorObj = objSizeBox.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
            objSizeBox.Components(EyeShapeComponentTypes.triUIBehavior).remove(objTrnBehaviorObj)
        End If

        ' disabilito il comportamento ADDON
        If objSizeBox.Components(EyeShapeComponentTypes.triAddOn).Count > 0 Then
            Dim objTrnAddOnObj
            objTrnAddOnObj = objSizeBox.Components(EyeShapeComponentTypes.triAddOn).Item(1)
            objSizeBox.Components(EyeShapeComponentTypes.triAddOn).remove(objTrnAddOnObj)
        End If


        Dim objSzBox

        objSzBox = objSizeBox.Components(EyeShapeComponentTypes.triSizeBox).Item(1)

        ' Hides all three resize handles and the box outline, so the body can only be sized
        ' through the parameters set below.
        objSzBox.Variable(EyeSizeboxComponentVariables.triHideLengthHandles).Value = 1
        objSzBox.Variable(EyeSizeboxComponentVariables.triHideWidthHandles).Value = 1
        objSzBox.Variable(EyeSizeboxComponentVariables.triHideHeightHandles).Value = 1

        objSzBox.Variable(EyeSizeboxComponentVariables.triDisplayType).Value = EyeSizeboxDisplayTypes.triNoDisplay

        ' indivuduo le info della part. per impostare le nuove proporzioni
        ' ALT LARG PROF
        ' x, y, z
        Utils.GetSizeboxDimension(objSizeBox, lX, lY, lZ)

        ' Writes the measured dimensions straight back, so the box keeps its current size before
        ' its expressions are replaced.
        Utils.SetSizeboxDimension(objSizeBox, lX, lY, lZ)

        If objSizeBox.Components(EyeShapeComponentTypes.triParameters).Count > 0 Then

            Dim objParamList As Object

            objParamList = objSizeBox.Components(EyeShapeComponentTypes.triParameters).Item(1)
            If Not objParamList Is Nothing Then

                Dim iNumPar As Integer, lParamId As Long

                iNumPar = objParamList.NumberOfParameters
                For i = 1 To iNumPar
                    lParamId = objParamList.GetParameterAt(i)
                    Dim iValParam As Double = objParamList.ParameterValue(lParamId)
                    ' Clearing each expression and rewriting the value it had turns every
                    ' parameter into a plain number. The child then no longer follows its original
                    ' formulas.
                    objParamList.Parameterexpression(lParamId) = ""
                    objParamList.ParameterValue(lParamId) = iValParam
                Next i

            End If
        End If

        ' lghezza, larghezza e profondit
        If Not strAlt = "" Then
            ' Restores only the drawer sizes that were read successfully at the start.
            ParamUtils.SetLengthParamInShape(objAssDrawer, "Alt", 0, strAlt)
        End If
        If Not strLarg = "" Then
            ParamUtils.SetLengthParamInShape(objAssDrawer, "Larg", 0, strLarg)
        End If
        If Not strProf = "" Then
            ParamUtils.SetLengthParamInShape(objAssDrawer, "Prof", 0, strProf)
        End If

        ' The child's sizes now follow the drawer's parameters by expression, so resizing the
        ' drawer resizes the body.
        ParamUtils.SetLengthParamInShape(objSizeBox, "Alt", 0, "Parent\Params\Alt")
        ParamUtils.SetLengthParamInShape(objSizeBox, "Larg", 0, "Parent\Params\Larg")
        ParamUtils.SetLengthParamInShape(objSizeBox, "Prof", 0, "Parent\Params\Prof")

        ' x, y, z
        Dim bHeight As Boolean = False
        Dim bDepth As Boolean = False
        Dim bWidth As Boolean = False
        ' Flags stay False when the size box has no variable component. The Boolean result is
        ' ignored here.
        GetFixedDimensions(objSizeBox, bHeight, bDepth, bWidth)

        ' se true: blocco l'espressione della misura
        If Not bHeight Then
            ' An unlocked dimension is driven by the drawer parameter. A locked one instead copies
            ' the body's measured size into the drawer parameter.
            Utils.SetSizeboxExpression_H(objSizeBox, "Alt")
        Else
            ' mantengo la larghezza della sizeox
            ParamUtils.SetLengthParamInShape(objAssDrawer, "Alt", lX, "")
        End If

        ' se true: blocco l'espressione della misura
        If Not bWidth Then
            Utils.SetSizeboxExpression_L(objSizeBox, "Larg")
        Else
            ' The mapping is Alt from lX, Larg from lZ and Prof from lY, so width follows the size
            ' box's z value.
            ParamUtils.SetLengthParamInShape(objAssDrawer, "Larg", lZ, "")
        End If

        ' se true: blocco l'espressione della misura
        If Not bDepth Then
            Utils.SetSizeboxExpression_W(objSizeBox, "Prof")
        Else
            ParamUtils.SetLengthParamInShape(objAssDrawer, "Prof", lY, "")
        End If

        ' Copies the body's lock flags onto the drawer so later resizing sees the same fixed
        ' dimensions.
        SetFixedDimensions(objAssDrawer, bHeight, bDepth, bWidth)

        ' rigenero la sizebox nel doc principale
        objSizeBox.update()
        ' The page is refreshed after the shape so the parameter links take effect in the main
        ' document.
        objSizeBox.page().update()


        SetBodyDrawerName(objAssDrawer, strDrawerName)

        SetBodyDrawerName(objSizeBox, strDrawerName)


        ImportBodyDrawer = obj

    End Function


    ''' <summary>
    ''' Returns True only when a variable component exists. Otherwise it returns False and leaves
    ''' the ByRef flags untouched.
    ''' </summary>
    Private Function GetFixedDimensions(objAss As Object, ByRef bHeight As Boolean, ByRef bDepth As Boolean, ByRef bWidth As Boolean) As Boolean

        If objAss.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objVar As Object

            objVar = objAss.Components(EyeShapeComponentTypes.triVariable).Item(1)

            ' Number variables 75, 76 and 77 hold the height, depth and width lock flags; any
            ' nonzero value reads as True.
            bHeight = objVar.Variable(EyeVariableComponentVariables.triNumber, 75).value
            bDepth = objVar.Variable(EyeVariableComponentVariables.triNumber, 76).value
            bWidth = objVar.Variable(EyeVariableComponentVariables.triNumber, 77).value

            GetFixedDimensions = True
        End If

    End Function

    Private Sub SetFixedDimensions(objAss As Object, bHeight As Boolean, bDepth As Boolean, bWidth As Boolean)

        If objAss.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objVar As Object

            objVar = objAss.Components(EyeShapeComponentTypes.triVariable).Item(1)

            ' CInt(True) is -1 in VB, so a locked flag is stored as -1 and an unlocked one as 0;
            ' both read back correctly in GetFixedDimensions.
            objVar.Variable(EyeVariableComponentVariables.triNumber, 75).value = CInt(bHeight)
            objVar.Variable(EyeVariableComponentVariables.triNumber, 76).value = CInt(bDepth)
            objVar.Variable(EyeVariableComponentVariables.triNumber, 77).value = CInt(bWidth)

        End If

    End Sub

    Private Function AreAllDialogClosed(objApp As Object) As Boolean

        AreAllDialogClosed = True

    End Function


#End Region

#Region "21-09-2022 - GESTIONE CINGHIA COMPONENTE HW"

    ''' <summary>
    ''' Returns Nothing when the part is itself an HW component, has no variable component, or has
    ''' no linked code that matches a sibling.
    ''' </summary>
    Public Function GetHWAssociatedToPart(objTShapePart As Object) As Object()

        Dim arrIntIdAssociate() As Object = Nothing

        Dim objTS As Object

        Dim k As Integer = 0

        ' Starts with one empty slot. The last slot is always the empty one waiting to be filled,
        ' so later loops stop one short of the end.
        Dim strParam(0) As String

        Dim val1 As Integer

        Dim bGia As Boolean

        ' assembly dello sportello selezionato
        Dim objAss As Object = objTShapePart.instanceshape


        If objAss.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            objTS = objAss.Components(EyeShapeComponentTypes.triVariable).Item(1)

            If objTS.Variable(EyeVariableComponentVariables.triName, 1).value = "HWComponent" Then
                Exit Function
            End If

            ' RECUPERO I CODICI DEI COMPONENTI HW ASSOCIATI ALLO SPORTELLO IN OGGETTO
            Do

                Dim ll As Integer

                ' Codes are read from number variables 2000 upward. A zero ends the scan, while a
                ' negative value is skipped and the scan goes on.
                If objTS.Variable(EyeVariableComponentVariables.triNumber, 2000 + k).value > 0 Then

                    ' CODICE
                    ll = objTS.Variable(EyeVariableComponentVariables.triNumber, 2000 + k).value


                    bGia = False
                    For k0 As Integer = 0 To strParam.Length - 1
                        ' Val stops at the semicolon, so "5;0" compares as 5. The trailing empty
                        ' slot gives 0, which never equals a positive code.
                        If Val(strParam(k0)) = ll Then
                            bGia = True
                            Exit For
                        End If
                    Next
                    If Not bGia Then

                        ' Each entry stores the code and its slot offset, for example "7;1" for
                        ' code 7 in variable 2001.
                        strParam(UBound(strParam)) = CStr(ll) & ";" & k
                        ReDim Preserve strParam(strParam.Length)

                    End If

                ElseIf objTS.Variable(EyeVariableComponentVariables.triNumber, 2000 + k).value = 0 Then
                    ' INSERISCO CASO PER USCIRE DAL LOOP CON IL PRIMO CODICE UGUALE A 0
                    Exit Do

                End If

                k = k + 1

                ' Caps the scan at variables 2000 to 2099.
                If k = 100 Then
                    Exit Do
                End If

            Loop

        End If

        arrIntIdAssociate = Nothing

        k = 0

        For i As Integer = 0 To strParam.Length - 2

            Dim sStr() As String
            Const sSub As String = ";"

            ' Splits an entry back into the code and the slot offset it was read from.
            sStr = strParam(i).Split(CStr(sSub))
            val1 = Val(sStr(0))
            k = Val(sStr(1))

            If val1 > 0 Then

                Dim objSiblingPart As Object = Nothing

                ' Searches only the parts that share the same parent as the given part.
                objSiblingPart = findTShapePartInAssembly(objTShapePart.Parent.ChildShapes, 1, val1)

                If objSiblingPart IsNot Nothing Then

                    ' The result array is indexed by slot offset. For example, codes 5, 7, 5, 0
                    ' keep "5;0" and "7;1"; if only code 7 is found, index 0 stays Nothing and
                    ' index 1 holds the part.
                    ReDim Preserve arrIntIdAssociate(k)

                    arrIntIdAssociate(k) = objSiblingPart

                    k = k + 1

                End If

            End If

        Next

        GetHWAssociatedToPart = arrIntIdAssociate
    End Function

#End Region

End Class
