' Writes a bill of materials as a plain-text stream of bracketed blocks holding "key = value"
' lines. exportHardwareData writes one [StartHardware] block for each hardware part or collapsed
' assembly, then recurses into expanded assemblies. exportPartData writes one [StartPart] block
' with placement, identifiers, custom properties and a feature index. Unit prices and material
' data come from worksheets held in form fields; each lookup matches the key in column 0 without
' regard to case or surrounding spaces. Decimal commas in written numbers are turned into dots, so
' the output reads the same under any culture.
Imports System.IO
Imports System.Windows.Forms
Imports System.Drawing
Imports VB = Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.ComponentModel


Imports GARDENIASafeLib
Imports pannelloNs
Imports JalsarioMain
Imports Infragistics.Win.UltraWinTree


Imports Infragistics.Documents.Excel
Imports BelneLio.Geometry
Imports interop.ValvaVik

Partial Public Class dlgBOM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks one element and, for an expanded assembly, its children, writing hardware blocks to
    ''' the caller's open writer. The writer is only written to here, never flushed or closed.
    ''' </summary>
    Private Sub exportHardwareData(ByVal cStreamWriter As StreamWriter, ByVal strParentName As String, ByVal cIZelm As IZElement, ByVal objHWAssTShape As Object, ByVal iLevel As Integer)

        ' Mode 0 hands the whole job to the older exporter and writes nothing here.
        If (Utils.GetBOMHWManagementMode() = 0) Then
            exportHardwareDataOLD(cStreamWriter, strParentName, cIZelm, objHWAssTShape, iLevel)
            Return
        End If


        Dim strHWPN As String
        Dim strHWDescription As String
        ' Zero here means no user-set quantity; the block written below turns that into 1.
        Dim iQuantity As Integer = 0
        Dim strUnitPrice As String = ""
        Dim bIncludedInBOM As Boolean = True
        Dim bSubItemsAsHW As Boolean = True
        ' Assemblies and parts expose the same BOM fields through different interfaces, so the
        ' element is cast to whichever one matches its type.
        If (cIZelm.Type = eZElementType.Z_ELEMENT_ASSEMBLY) Then
            Dim cAssembly As IZAssembly
            cAssembly = cIZelm
            strHWPN = cAssembly.BOMPartNumber
            strHWDescription = cAssembly.BOMDescription
            If (cAssembly.UseUserSetBOMQuantity = True) Then
                iQuantity = cAssembly.UserSetBOMQuantity
            End If

            bIncludedInBOM = cAssembly.IncludedInBOM
            Dim bCollapsed As Boolean = False
            ' The Boolean return value is kept, not the ByRef flag. It decides whether the
            ' assembly's children are exported on their own (True) or the assembly is written as
            ' one hardware item (False).
            bSubItemsAsHW = cAssembly.GetExpansionStateInBOM(bCollapsed)
        Else
            Dim cPart As IZPart
            cPart = cIZelm
            strHWPN = cPart.BOMPartNumber
            strHWDescription = cPart.BOMDescription
            If (cPart.UseUserSetBOMQuantity = True) Then
                iQuantity = cPart.UserSetBOMQuantity
            End If

            bIncludedInBOM = cPart.IncludedInBOM

        End If

        ' An excluded element returns before the recursion at the end, so its whole subtree is
        ' left out of the export.
        If bIncludedInBOM = False Then
            Return
        End If

        ' An empty part number takes both the parent's part number and its description. If the
        ' parent is not an assembly, the cast throws, the error is swallowed, and the empty values
        ' stay.
        Try
            If strHWPN = "" Then
                Dim cParentElem As IZElement = cIZelm.GetParent()
                Dim cParentAsm As IZAssembly
                cParentAsm = cParentElem
                strHWPN = cParentAsm.BOMPartNumber
                strHWDescription = cParentAsm.BOMDescription
            End If
        Catch ex As Exception

        End Try


        ' A block is written for every non-assembly, and for an assembly only when its expansion
        ' state is False. An expanded assembly writes no block of its own.
        If (bSubItemsAsHW = False) Or (cIZelm.Type <> eZElementType.Z_ELEMENT_ASSEMBLY) Then
            Dim iHWQuantity As Integer
            iHWQuantity = 1
            ' For example, UserSetBOMQuantity 3 gives "Name = Bolt [3]" and "Quantity = 3". With
            ' no user quantity, or a value of 0 or less, both show 1.
            If (iQuantity > 0) Then
                iHWQuantity = iQuantity
            End If
            cStreamWriter.WriteLine("[StartHardware]")
            cStreamWriter.WriteLine("Parent = " & strParentName)
            cStreamWriter.WriteLine("Type = Hardware")
            cStreamWriter.WriteLine("Name = " & cIZelm.Name & " " & "[" & iHWQuantity & "]")
            cStreamWriter.WriteLine("PartNumber = " & strHWPN)
            cStreamWriter.WriteLine("Description = " & strHWDescription)
            cStreamWriter.WriteLine("Quantity = " & iHWQuantity)

            Dim strGARDENIA_PRICE_FromCustomData As String = ""
            Dim cIZCustomPropertyMgr As IZCustomPropMgr
            ' The same custom-property manager feeds the CustomData section and the fallback
            ' GARDENIA_PRICE read in this loop.
            cIZCustomPropertyMgr = cIZelm.GetCustomPropMgr(True)

            cStreamWriter.WriteLine("[StartCustomData]")
            Dim sKey = ""                   'Custom Property name. 
            Dim varValue = Nothing          'Custom Property value. 

            'Loop through all the custom properties. 
            Dim i As Integer
            For i = 0 To cIZCustomPropertyMgr.Count - 1                'Note, properties are indexed from 0. 
                sKey = ""                     'Reset for next loop. 
                varValue = Nothing              'Reset for next loop. 

                'Get the custom data. At this point sKey will be the property 
                'name and varValue will be the property value. 
                cIZCustomPropertyMgr.GetAt(i, sKey, varValue)
                If (sKey <> "") Then
                    ' Every property is written, including GARDENIA_PRICE; a Nothing value yields
                    ' an empty right-hand side.
                    cStreamWriter.WriteLine(sKey + " = " & varValue)
                    If (sKey = "GARDENIA_PRICE") Then
                        If (varValue IsNot Nothing) Then
                            strGARDENIA_PRICE_FromCustomData = varValue.ToString()
                        End If
                    End If
                End If
            Next i
            cStreamWriter.WriteLine("[EndCustomData]")

            ' The spreadsheet is searched by the part number after the parent fallback above, so
            ' inherited numbers get priced too.
            If (m_cWorkSheetHWPrices IsNot Nothing) Then
                strUnitPrice = GetHWPriceFromExcelSheet(strHWPN)

            End If

            ' A price from the spreadsheet always wins; the GARDENIA_PRICE custom property is used
            ' only when the sheet gave nothing.
            If (strUnitPrice = "") And (strGARDENIA_PRICE_FromCustomData <> "") Then
                strUnitPrice = strGARDENIA_PRICE_FromCustomData
            End If


            cStreamWriter.WriteLine("[StartHWParameters]")

            ' The shape is late-bound. Only the first child shape (index 1) and the first
            ' parameter shape it yields are read, and their parameters are written in index order
            ' from 1 to NumberOfParameters.
            If (objHWAssTShape.childshapes IsNot Nothing) Then

                If (objHWAssTShape.childshapes.count > 0) Then

                    Dim cOutputParams As New ArrayList()
                    Dim objTShape As Object = objHWAssTShape.childshapes.item(1).instanceshape
                    If (ParamUtils.GetParamsInShape(objTShape, cOutputParams, False)) > 0 Then
                        Dim cParamTshape As Object = cOutputParams(0)

                        Dim iCount As Integer = CInt(cParamTshape.NumberOfParameters)
                        For iIndex As Integer = 1 To iCount
                            Dim lId As Long = cParamTshape.GetParameterAt(iIndex)
                            Dim sParamName As String = cParamTshape.ParameterName(lId)
                            Dim val As Double = cParamTshape.Parametervalue(lId)
                            ' The value is written with a dot decimal separator; for example, 2,5
                            ' on a comma culture becomes "2.5".
                            cStreamWriter.WriteLine(sParamName + " = " + val.ToString().Replace(",", "."))
                        Next

                        cOutputParams.Clear()
                        cOutputParams = Nothing

                    End If
                End If
            End If

            cStreamWriter.WriteLine("[EndHWParameters]")

            ' UnitPrice comes after the parameter section and is left empty when neither the sheet
            ' nor the custom property gave a price.
            cStreamWriter.WriteLine("UnitPrice = " + strUnitPrice)

            cStreamWriter.WriteLine("[EndHardware]")
            cStreamWriter.WriteLine("")
        End If

        ' Children get the same strParentName and iLevel as this call, so nested hardware at any
        ' depth names the same parent.
        If (cIZelm.Type = eZElementType.Z_ELEMENT_ASSEMBLY) Then
            Dim cAssembly As IZAssembly
            cAssembly = cIZelm
            Dim bCollapsed As Boolean = False
            ' The same expansion test as bSubItemsAsHW: a collapsed assembly was written as one
            ' item above and its children are skipped.
            If (cAssembly.GetExpansionStateInBOM(bCollapsed) = True) Then
                Dim zeChildren As Object() = cIZelm.GetChildren()
                For Each cChild As IZElement In zeChildren
                    ' Each child's shape is resolved on m_objPage so the recursive call can read
                    ' that child's own parameters.
                    Dim objChildShape = Utils.XformIZElementToTShape(m_objPage, cChild)
                    exportHardwareData(cStreamWriter, strParentName, cChild, objChildShape, iLevel)
                Next
            End If
        End If



    End Sub

    ''' <summary>
    ''' Reads part numbers from column 0 and prices from column 1, starting at row 1, so row 0 is
    ''' never matched. The scan stops at the first empty cell in column 0 or after 5001 rows. It
    ''' does not stop at a match, so the last matching row's price is returned. Any exception
    ''' returns whatever was found before it, possibly "".
    ''' </summary>
    Private Function GetHWPriceFromExcelSheet(ByVal strPN As String) As String
        Dim strHWPrice As String = ""

        Try
            Dim iRowCount As Integer = 0
            Dim iRowIndex As Integer = 1

            Dim strReadPN = ""
            Dim i As Object = 0

            strReadPN = ""
            While (1 = 1)
                iRowCount += 1
                Dim objCell = m_cWorkSheetHWPrices.Rows(iRowIndex).Cells(i).Value

                If (objCell Is Nothing) Then
                    Exit While
                End If

                strReadPN = objCell.ToString()
                ' For example, strPN "ab-1 " matches a cell "AB-1", and a price cell 12,5 is
                ' returned as "12.5".
                If (strReadPN.Trim().ToUpper() = strPN.Trim().ToUpper()) Then
                    Dim sPrice = m_cWorkSheetHWPrices.Rows(iRowIndex).Cells(i + 1).Value()
                    If (sPrice IsNot Nothing) Then
                        strHWPrice = sPrice.ToString().Replace(",", ".")
                    End If
                End If
                ' iRowCount grows before this test, so the scan ends after reading row 5001 at
                ' most.
                If (iRowCount > 5000) Then
                    Exit While
                End If

                iRowIndex += 1
            End While

        Catch ex As Exception

        End Try

        Return strHWPrice

    End Function


    ''' <summary>
    ''' Returns "" when the material-price sheet is not loaded. Otherwise it scans column 0 from row
    ''' 1 and returns the column-1 value of the first matching row.
    ''' </summary>
    Private Function GetMaterialPriceFromExcel(ByVal strMaterialType As String) As String

        Dim strMaterialPrice As String = ""
        Dim buff As String = ""
        If (m_cWorkSheetMaterialPrices IsNot Nothing) Then
            Try

                Dim iRowCount As Integer = 0
                Dim iRowIndex As Integer = 1

                Dim strReadPN = ""
                Dim i As Object = 0

                strReadPN = ""
                Do
                    Dim objCell = m_cWorkSheetMaterialPrices.Rows(iRowIndex).Cells(i).Value

                    ' Only consecutive empty cells count toward the stop limit. Any non-empty cell
                    ' resets the count, so gaps of up to 49 blank rows are crossed.
                    If (objCell IsNot Nothing) Then
                        iRowCount = 0  'reset counter
                        strReadPN = objCell.ToString()
                        If (strReadPN.Trim().ToUpper() = strMaterialType.Trim().ToUpper()) Then
                            Dim sPrice = m_cWorkSheetMaterialPrices.Rows(iRowIndex).Cells(i + 1).Value()
                            ' An empty price cell makes this call throw; the Catch swallows it and
                            ' the function returns "".
                            buff = sPrice.ToString().Replace(",", ".")
                            strMaterialPrice = buff
                            Exit Do
                        End If
                    Else
                        iRowCount = iRowCount + 1
                    End If

                    iRowIndex += 1
                Loop Until iRowCount >= 50

            Catch ex As Exception

            End Try
        End If

        Return strMaterialPrice

    End Function

    ''' <summary>
    ''' Builds "header=value" pairs for the first row whose column 0 matches. Each header is taken
    ''' from row 0 of the same column. When the sheet is not loaded, the function reaches End
    ''' Function without a Return and so yields Nothing instead of a list.
    ''' </summary>
    Private Function GetMaterialDataFromExcel(ByVal strMaterialType As String) As List(Of String)

        Dim listMaterialData = New List(Of String)

        If (m_cWorkSheetMaterialData IsNot Nothing) Then
            Try
                Dim iRowCount As Integer = 0
                Dim iRowIndex As Integer = 1

                Dim strReadPN = ""
                Dim i As Object = 0

                strReadPN = ""
                Do
                    Dim objCell = m_cWorkSheetMaterialData.Rows(iRowIndex).Cells(i).Value

                    If (objCell IsNot Nothing) Then
                        iRowCount = 0  'reset counter
                        strReadPN = objCell.ToString()
                        ' For example, with headers Type/Density/Color in row 0 and a row "STEEL",
                        ' 7.85, grey, the result is "Density=7.85" then "Color=grey".
                        If (strReadPN.Trim().ToUpper() = strMaterialType.Trim().ToUpper()) Then
                            Dim sMatData = m_cWorkSheetMaterialData.Rows(iRowIndex).Cells(i + 1).Value()
                            If (sMatData IsNot Nothing) Then
                                Dim sMatName = m_cWorkSheetMaterialData.Rows(0).Cells(i + 1).Value()
                                If (sMatName IsNot Nothing) Then
                                    Dim record = sMatName.ToString() + "=" + sMatData.ToString()
                                    listMaterialData.Add(record)
                                    Dim iJ As Integer
                                    ' Columns 2 through 22 are tried after column 1, so one row
                                    ' gives at most 22 pairs. The first empty value or header ends
                                    ' the whole search. If all 21 are filled, the scan goes on and
                                    ' a later matching row may append more.
                                    For iJ = 0 To 20
                                        sMatData = m_cWorkSheetMaterialData.Rows(iRowIndex).Cells(i + 2 + iJ).Value()
                                        If (sMatData IsNot Nothing) Then
                                            sMatName = m_cWorkSheetMaterialData.Rows(0).Cells(i + 2 + iJ).Value()
                                            If (sMatName IsNot Nothing) Then
                                                record = sMatName.ToString() + "=" + sMatData.ToString()
                                                listMaterialData.Add(record)
                                            Else
                                                Exit Do
                                            End If
                                        Else
                                            Exit Do

                                        End If
                                    Next
                                Else

                                    Exit Do

                                End If

                            Else
                                Exit Do
                            End If
                        End If
                    Else
                        iRowCount = iRowCount + 1
                    End If

                    iRowIndex += 1
                Loop Until iRowCount >= 50

            Catch ex As Exception
            End Try

            Return listMaterialData

        End If

    End Function


    ''' <summary>
    ''' Writes one part block. Its identifiers are collected first so they can be written as
    ''' dedicated lines ahead of the rest of the custom data. cIZelm must be a part, because it is
    ''' cast to IZPart at once.
    ''' </summary>
    Private Sub exportPartData(ByVal cStreamWriter As StreamWriter, ByVal strParentName As String, ByVal cIZelm As IZElement, ByVal objShape As Object, ByVal iLevel As Integer)

        Dim cIZpart As IZPart
        cIZpart = cIZelm

        Dim GARDENIA_CAB_ID = ""
        Dim GARDENIA_ID = ""
        Dim GARDENIA_IDCODE = ""

        Dim cIZCustomPropertyMgr As IZCustomPropMgr
        cIZCustomPropertyMgr = cIZelm.GetCustomPropMgr(True)

        Dim sKey As String = ""                   'Custom Property name. 
        Dim varValue = Nothing          'Custom Property value. 

        'Loop through all the custom properties. 
        Dim i As Integer
        For i = 0 To cIZCustomPropertyMgr.Count - 1                'Note, properties are indexed from 0. 
            sKey = ""                     'Reset for next loop. 
            varValue = Nothing              'Reset for next loop. 

            'Get the custom data. At this point sKey will be the property 
            'name and varValue will be the property value. 
            cIZCustomPropertyMgr.GetAt(i, sKey, varValue)
            ' A Nothing value converts to Nothing, which VB treats as "" in the comparison and
            ' concatenations below.
            If (sKey = "GARDENIA_ID") Then

                GARDENIA_ID = CType(varValue, String)
            End If

            If (sKey = "GARDENIA_IDCODE") Then

                GARDENIA_IDCODE = CType(varValue, String)
            End If

            If (sKey = "GARDENIA_CAB_ID") Then

                GARDENIA_CAB_ID = CType(varValue, String)
            End If

        Next i

        ' An element without its own GARDENIA_IDCODE is exported with its GARDENIA_ID instead.
        If (GARDENIA_IDCODE = "") Then
            GARDENIA_IDCODE = GARDENIA_ID
        End If


        Dim STR As String = getPathFileINI(cIZelm)
        Dim cIZElementScene As IZSceneElement = cIZelm
        ' The part's global transform is turned into a matrix on the shape's page, then split into
        ' a translation and an axis-angle rotation.
        Dim dMathUnit As IZMathMatrix = cIZElementScene.GetTransformToGlobal()
        Dim mtx As ICAOCommon.ICMatrix4d = Utils.GetMatrix4dFromArray(dMathUnit.Data, objShape.page)

        Dim TX As Double, TY As Double, TZ As Double
        mtx.GetTranslation(TX, TY, TZ)

        Dim AX As Double, AY As Double, AZ As Double, Ang As Double
        mtx.GetAxisAndAngle(AX, AY, AZ, Ang)

        ' All seven values are rounded to m_iPrecision decimals; for example, 12.34567 at
        ' precision 2 becomes 12.35.
        TX = Math.Round(TX, m_iPrecision)
        TY = Math.Round(TY, m_iPrecision)
        TZ = Math.Round(TZ, m_iPrecision)

        AX = Math.Round(AX, m_iPrecision)
        AY = Math.Round(AY, m_iPrecision)
        AZ = Math.Round(AZ, m_iPrecision)
        Ang = Math.Round(Ang, m_iPrecision)

        cStreamWriter.WriteLine("[StartPart]")
        ' Position is written as "x;y;z" and Rotation as "ax;ay;az;angle", with any decimal comma
        ' turned into a dot so the semicolons stay the only separators.
        cStreamWriter.WriteLine("Position = " + TX.ToString().Replace(",", ".") + ";" + TY.ToString().Replace(",", ".") + ";" + TZ.ToString().Replace(",", "."))
        cStreamWriter.WriteLine("Rotation = " + AX.ToString().Replace(",", ".") + ";" + AY.ToString().Replace(",", ".") + ";" + AZ.ToString().Replace(",", ".") + ";" + Ang.ToString().Replace(",", "."))
        cStreamWriter.WriteLine("PathFileINI = " & STR)
        cStreamWriter.WriteLine("Parent = " & strParentName)

        cStreamWriter.WriteLine("Type = " & "Part")
        cStreamWriter.WriteLine("Name = " & cIZelm.Name)
        cStreamWriter.WriteLine("PartNumber = " & cIZpart.BOMPartNumber)
        cStreamWriter.WriteLine("Description = " & cIZpart.BOMDescription)
        cStreamWriter.WriteLine("GARDENIA_ID = " & GARDENIA_ID)
        cStreamWriter.WriteLine("GARDENIA_IDCODE = " & GARDENIA_IDCODE)
        cStreamWriter.WriteLine("GARDENIA_CAB_ID = " & GARDENIA_CAB_ID)

        ' Unlike the hardware block, a user-set quantity is written exactly as stored, even 0.
        If (cIZpart.UseUserSetBOMQuantity = True) Then
            cStreamWriter.WriteLine("Quantity = " & cIZpart.UserSetBOMQuantity)
        Else
            cStreamWriter.WriteLine("Quantity = " & "1")
        End If

        ' This second pass over the properties writes everything except the three identifiers, so
        ' those appear only once, on their own lines above.
        cIZCustomPropertyMgr = cIZelm.GetCustomPropMgr(True)
        'Setup return values for functions which populate the arguments passed 'ByRef'. 
        ' As key holds the name of a required property and value the value, the 'ByRef' 
        ' values should be initialized to an empty string and nothing respectively.  
        cStreamWriter.WriteLine("[StartCustomData]")
        sKey = ""                   'Custom Property name. 
        varValue = Nothing          'Custom Property value. 

        'Loop through all the custom properties. 
        For i = 0 To cIZCustomPropertyMgr.Count - 1                'Note, properties are indexed From 0. 
            sKey = ""                     'Reset for next loop. 
            varValue = Nothing              'Reset for next loop. 

            'Get the custom data. At this point sKey will be the property 
            'name and varValue will be the property value. 
            cIZCustomPropertyMgr.GetAt(i, sKey, varValue)
            If (sKey <> "") Then
                If (sKey <> "GARDENIA_ID") And (sKey <> "GARDENIA_IDCODE") And (sKey <> "GARDENIA_CAB_ID") Then
                    cStreamWriter.WriteLine(sKey + " = " & varValue)
                End If
            End If
        Next i

        cStreamWriter.WriteLine("[EndCustomData]")

        ' The feature index reported by BodyFeatures for this element and shape is written as the
        ' Features value.
        Dim objFeature As New BodyFeatures(cIZelm, objShape)

        Dim iFeatureIndex As Integer = objFeature.GetFeatureIndex()

        cStreamWriter.WriteLine("Features = " & CStr(iFeatureIndex))


        cStreamWriter.WriteLine("[EndPart]")
        ' The blank line separates this block from the next one, as in the hardware output.
        cStreamWriter.WriteLine("")

    End Sub

End Class
