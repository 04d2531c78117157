Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Imports DordaTra
Imports DordaTra.EyeShapeComponentTypes
Imports DordaTra.EyeVariableComponentType
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Graphics
Imports Infragistics.Shared
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win
Imports System.Windows.Forms
Imports Eyeshot
Imports System.Runtime
Imports System.Drawing.Image
Imports CX_ICAOCommon
Imports GARDENIADrill


Partial Public Class Hardware

    ''' <summary>
    ''' Sostituisce eventualemente l'assembly del corpo dai cassetti componibli.
    ''' </summary>
    ''' <param name="objDrawer"></param>
    ''' <param name="dH"></param>
    ''' <param name="dW"></param>
    ''' <param name="dD"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReplaceBodyOfComposedDrawer(ByVal objDrawer As Object, ByVal dH As Double, ByVal dW As Double, ByVal dD As Double) As Boolean
        ' Acts only on drawers of type 1. The body name is chosen from the drawer's configurations
        ' for dH, dW and dD. If that name differs from the body name stored on the drawer itself,
        ' the old body is deleted and the new one imported; otherwise the fixed dimensions of the
        ' current body are copied to the drawer. Returns True only when a body was imported.
        Dim bReplaced As Boolean = False
        If GetDrawerType(objDrawer) = 1 Then
            'Legge dagli attributi le configurazioni che suggeriscono il disegno del cassetto
            Dim cCOnfigs() As DrawerConfig = GetDrawerConfigs(objDrawer)
            If Not IsNothing(cCOnfigs) Then
                If cCOnfigs.Length > 0 Then
                    'Determina il nome del disegno più indicato per l'abbinamento con il cassetto corrente, a seconda delle sue dimensioni
                    Dim strBodyToInsert As String = GetBodyNameToInsert(cCOnfigs, dH, dW, dD)
                    'Adesso verifica se il corpo attualmente inserito coincide con quello serve con tali dimensioni
                    Dim objBodyToReplace As Object = GetBodyAssemblyToReplace(objDrawer)
                    If strBodyToInsert <> GetBodyDrawerName(objDrawer) Then
                        ' Prima del rimpiazzo ri-posiziona il corpo al valore nullo. Serve una volta effettuata la lavorazione
                        Dim cBP As New BackupParams(objDrawer)
                        ' Restore runs even when the chosen name is empty. In that case the old
                        ' body stays deleted and the result is False.
                        cBP.SetNullValue(Nothing)
                        ' Il corpo va sostituito.
                        ' Prima di importare il nuovo corpo, cancella il vecchio
                        If Not IsNothing(objBodyToReplace) Then
                            Dim cSU As New ICAOCommon.SceneUtils
                            cSU.DeleteShape(objBodyToReplace)
                        End If
                        ' Se serve un nuovo corpo, importalo
                        If strBodyToInsert <> "" Then
                            ImportBodyDrawer(objDrawer, strBodyToInsert)
                            bReplaced = True
                        End If
                        cBP.RestoreParams(objDrawer)
                    Else
                        ' Il corpo inserito potrebbbe avere le larghezze, profondità ed altezze fissate. In questo caso, il cassetto stesso non deve prendere le misure minime / massime ma
                        ' adeguarsi alla larghezza fissata del corpo
                        Dim bFixedH As Boolean = False
                        Dim bFixedW As Boolean = False
                        Dim bFixedD As Boolean = False
                        If Not IsNothing(objBodyToReplace) Then
                            ' Note the argument order H, D, W, which is used the same way in
                            ' SetFixedDimensions.
                            GetFixedDimensions(objBodyToReplace, bFixedH, bFixedD, bFixedW)
                        End If
                        SetFixedDimensions(objDrawer, bFixedH, bFixedD, bFixedW)
                    End If
                End If
            End If

        End If

        Return bReplaced
    End Function

    ''' <summary>
    ''' Writes the name into variable 59 of the first variable component, adding a component when
    ''' the shape has none.
    ''' </summary>
    Private Sub SetBodyDrawerName(ByVal objAss As Object, ByVal strName As String)
        Dim cNewVar As Object
        If objAss.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            cNewVar = objAss.Components(EyeShapeComponentTypes.triVariable).Item(1)
        Else
            cNewVar = objAss.Components(EyeShapeComponentTypes.triVariable).Add
        End If
        If Not IsNothing(cNewVar) Then
            cNewVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 59).value = strName
        End If
    End Sub

    Private Function GetBodyDrawerName(ByVal objAss As Object) As String
        Dim strBodyname As String = ""
        ' Returns an empty string when the shape has no variable component. Otherwise it returns
        ' variable 59 of the first component.
        If objAss.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objVar As Object
            objVar = objAss.Components(EyeShapeComponentTypes.triVariable).Item(1)
            strBodyname = objVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 59).value
        Else
        End If
        Return strBodyname
    End Function

    ''' <summary>
    ''' Restituisce un flag che individua il tipo di cassetto
    ''' </summary>
    ''' <param name="objAss"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDrawerType(ByVal objAss As Object) As Integer
        ' The type is the numeric variable 58 of the first variable component, or 0 when there is
        ' none.
        Dim iVal As Integer = 0
        If objAss.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objVar As Object
            objVar = objAss.Components(EyeShapeComponentTypes.triVariable).Item(1)
            iVal = objVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 58).value
        Else
        End If
        Return iVal
    End Function

    ''' <summary>
    ''' Restituisce le configurazioni in attr su cassetti composti
    ''' </summary>
    ''' <param name="objDrawer"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDrawerConfigs(ByVal objDrawer As Object) As DrawerConfig()

        ' Reads the attribute sets GARDENIADrawerConfig_0, _1 and so on until one is missing,
        ' giving one DrawerConfig per set in index order.
        Dim cConfigs() As DrawerConfig = Nothing
        Dim iIdx As Integer = 0
        Dim cAttrMgr As interop.ValvaVik.IZAttributeMgr
        Dim cAttrSet As interop.ValvaVik.IZAttributeSet


        Dim cIZElement As interop.ValvaVik.IZElement = Utils.XformShapeToIZElement(objDrawer)

        ' Any failing call continues with the next statement. cAttrSet is reset to Nothing first,
        ' so a failed lookup ends the loop instead of repeating the previous set.
        On Error Resume Next
        If Not IsNothing(cIZElement) Then
            cAttrMgr = cIZElement.AttributeMgr
            Dim iContaConfig As Integer = 0
            Do
                cAttrSet = Nothing
                cAttrSet = cAttrMgr.GetAttributeSet("GARDENIADrawerConfig_" & iContaConfig)

                If Not IsNothing(cAttrSet) Then
                    ' A missing, empty or zero dimension becomes 1e16, so it never limits
                    ' selection. Commas become dots because Val reads only a dot as the decimal
                    ' separator: "12,5" gives 12.5 rather than 12.
                    Dim dDepth As Double = 1.0E+16
                    Dim strDepth As String = GetAttributeValue(cAttrSet, "Depth")
                    If strDepth <> "" Then dDepth = Val(strDepth.Replace(",", "."))
                    If dDepth = 0 Then dDepth = 1.0E+16

                    Dim dHeight As Double = 1.0E+16
                    Dim strHeight As String = GetAttributeValue(cAttrSet, "Height")
                    If strHeight <> "" Then dHeight = Val(strHeight.Replace(",", "."))
                    If dHeight = 0 Then dHeight = 1.0E+16

                    Dim dWidth As Double = 1.0E+16
                    Dim strWidth As String = GetAttributeValue(cAttrSet, "Width")
                    If strWidth <> "" Then dWidth = Val(strWidth.Replace(",", "."))
                    If dWidth = 0 Then dWidth = 1.0E+16

                    Dim strBodyDrawer As String = GetAttributeValue(cAttrSet, "BodyDrawer")

                    ' Crea la config da aggiungere
                    Dim cConfig As New DrawerConfig(dDepth, dHeight, dWidth, strBodyDrawer)
                    ' The array grows by one element per set. It is returned as Nothing when the
                    ' first set is missing.
                    ReDim Preserve cConfigs(iIdx)
                    cConfigs(iIdx) = cConfig
                    iIdx += 1
                    iContaConfig += 1

                Else
                    Exit Do
                End If
            Loop While True

        End If
        On Error GoTo 0

        Return cConfigs

    End Function

    ''' <summary>
    ''' Returns Nothing when the attribute is missing or reading it fails, which callers treat as an
    ''' empty string.
    ''' </summary>
    Private Function GetAttributeValue(cIZAttrSet As interop.ValvaVik.IZAttributeSet, strAttrName As String) As Object
        Dim objValue As Object = Nothing
        Try
            Dim cIZAttr As interop.ValvaVik.IZAttribute = cIZAttrSet.Item(strAttrName)
            If Not IsNothing(cIZAttr) Then
                objValue = cIZAttr.AttributeValue
            End If
        Catch ex As Exception
        End Try
        Return objValue
    End Function

    ''' <summary>
    ''' Restituisce il corpo attualmente inserito con il flag isbody=1
    ''' </summary>
    ''' <param name="objDrawer"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetBodyAssemblyToReplace(ByVal objDrawer As Object) As Object
        ' Only the shapes of the first group component are searched. The first one with a
        ' non-empty body name (variable 59) counts as the current body.
        Dim objBody As Object = Nothing
        ' Scorre le sotto-shape e cerca se c'è già un corpo
        If objDrawer.Components(triGroup).Item(1).Shapes.Count > 0 Then
            Dim iSubShapes As Integer = objDrawer.Components(triGroup).Item(1).Shapes.Count
            For i As Integer = 1 To iSubShapes
                Dim objSub As Object = objDrawer.Components(triGroup).Item(1).Shapes.Item(i)
                If Not IsNothing(objSub) Then
                    ' Verifica se è un corpo
                    Dim strDrawerName As String = GetBodyDrawerName(objSub)
                    If strDrawerName <> "" Then
                        objBody = objSub
                        Exit For
                    End If
                End If
            Next
        End If
        Return objBody
    End Function

    ''' <summary>
    ''' A configuration fits when each size, rounded to 4 decimals, is at or below its limit. A
    ''' later fit replaces the current choice only when it is strictly closer on all three sizes, so
    ''' a tie in any one keeps the earlier choice. For example, with dH=500 and dW=dD=300, limits
    ''' 600/400/400 give differences of 100 each, then 550/350/350 give 50 each and win. When
    ''' nothing fits, the result is an empty string.
    ''' </summary>
    Private Function GetBodyNameToInsert(ByVal cConfigs() As DrawerConfig, ByVal dH As Double, ByVal dW As Double, ByVal dD As Double) As String
        Dim strBodyToInsert As String = ""
        Dim dLastDiff1 As Double = 1.0E+16
        Dim dLastDiff2 As Double = 1.0E+16
        Dim dLastDiff3 As Double = 1.0E+16
        For iC As Integer = 0 To cConfigs.Length - 1
            Dim cConfig As DrawerConfig = cConfigs(iC)
            If Math.Round(dH, 4) <= cConfig.UntilHeight Then
                If Math.Abs(Math.Round(dH, 4) - cConfig.UntilHeight) < dLastDiff1 Then
                    If Math.Round(dD, 4) <= cConfig.UntilDepth Then
                        If Math.Abs(Math.Round(dD, 4) - cConfig.UntilDepth) < dLastDiff3 Then
                            If Math.Round(dW, 4) <= cConfig.UntilWidth Then
                                If Math.Abs(Math.Round(dW, 4) - cConfig.UntilWidth) < dLastDiff2 Then
                                    strBodyToInsert = cConfig.BodyDrawer
                                    dLastDiff1 = Math.Abs(Math.Round(dH, 4) - cConfig.UntilHeight)
                                    dLastDiff2 = Math.Abs(Math.Round(dW, 4) - cConfig.UntilWidth)
                                    dLastDiff3 = Math.Abs(Math.Round(dD, 4) - cConfig.UntilDepth)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        Return strBodyToInsert
    End Function


End Class
