' This partial Hardware code stores and finds hardware models under the library's
' "Hardware\Models" folder. SaveHWElementInLibrary first calls SearchFileInHWLibrary, which walks
' the subfolders through the recursive SearchFileInHWFolder looking for a matching .ics file. Only
' when no file is found does it save the first design element into the imported folder.
' IsHWComponentOutOfDate compares a model file's UTC write time with text kept in the variable
' component. BackupParams and RestoreParams copy the first three parameter expressions out and
' back, and RestoreParams writes back only the non-empty ones.
Imports System.Runtime.InteropServices
Imports System.IO
Imports JalsarioMain.Cls3DFuncs
Imports GARDENIADrill
Imports GARDENIASafeLib
Imports System.Math
Imports DordaTra

Partial Public Class Hardware
#Region "DECLARATIONS"

    ' Elementi comuni a più Forme (Pezzo serie LIBRERIA)


#End Region

    ''' <summary>
    ''' Returns True only when the file exists and its LastWriteTimeUtc text differs from variable 8
    ''' of the first variable component. A missing file gives False. The check compares ToString
    ''' text, so it depends on the current culture's date format.
    ''' </summary>
    Private Function IsHWComponentOutOfDate(strHWDir As String, strFileName As String) As Boolean
        Dim bRet As Boolean

        ' Item(1) is read before the file check, so the variable component must exist even when
        ' the file is missing.
        Dim objPart = m_objAssElements.Components(EyeShapeComponentTypes.triVariable).Item(1)
        Dim strLibDir As String = Utils.GetLibraryFolder()

        If Not strLibDir.EndsWith("\") Then
            strLibDir &= "\"
        End If
        Dim strHWDirectory As String = strLibDir & "Hardware\Models\"

        If My.Computer.FileSystem.FileExists(strHWDirectory & strHWDir & "\" & strFileName) Then
            Dim fileInfo As FileInfo = My.Computer.FileSystem.GetFileInfo(strHWDirectory & strHWDir & "\" & strFileName)
            Dim strUTC As String = fileInfo.LastWriteTimeUtc.ToString()
            If (objPart.Variable(EyeVariableComponentVariables.triName, 8).Value <> strUTC) Then
                bRet = True
            End If
        End If

        Return bRet

    End Function

    ''' <summary>
    ''' Routine che salva l'Hw su file. Se richiamata tramite programma esterno, il parametro strHWDir verrà impostato alla cartella
    ''' Hardware per cui il programma esterno dovrà costruire il file immagine. 
    ''' </summary>
    ''' <param name="strHWDir">Cartella libreria su cui salvare (Out). Il programma chiamente assumerà questa stringa come cartella per la foto.</param>
    ''' <param name="strName">Nome del file da salvare</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveHWElementInLibrary(ByRef strHWDir As String, strName As String) As Boolean

        ' bOk stays False when a same-named file already exists, so True means a new file was
        ' written. Any exception also gives False.
        Dim bOk As Boolean = False

        Try

            Dim strLibDir As String = Utils.GetLibraryFolder()
            If Not strLibDir.EndsWith("\") Then
                strLibDir &= "\"
            End If
            Dim strHWDirectory As String = strLibDir & "Hardware\Models\"

            ' The imported-folder name counts as no subfolder. For example, "Pumps" becomes
            ' "Pumps\" and the save path is Models\Pumps\<imported>\strName.
            If (strHWDir = My.Resources.SN_FOLDER_IMPORTED) Then
                strHWDir = ""
            End If

            If (strHWDir <> "") Then
                If (Not strHWDir.EndsWith("\")) Then strHWDir &= "\"
            End If

            ' A same-named file anywhere in the library wins, and nothing is saved. strHWDir
            ' becomes that file's folder relative to Models, so Models\A\B\x.ics gives "A\B".
            ' Replace is case-sensitive, so the casing of the two paths must match.
            Dim strFilepathFound As String = Hardware.SearchFileInHWLibrary(strHWDirectory, strName)
            If (strFilepathFound <> "") Then
                strHWDir = Path.GetDirectoryName(strFilepathFound).Replace(strHWDirectory, "")
            Else
                If Not My.Computer.FileSystem.DirectoryExists(strHWDirectory & strHWDir & My.Resources.SN_FOLDER_IMPORTED) Then
                    My.Computer.FileSystem.CreateDirectory(strHWDirectory & strHWDir & My.Resources.SN_FOLDER_IMPORTED)
                End If

                Dim DesignElem As interop.ValvaVik.IZElement
                ' Only the first child of the assembly elements is saved. Its element type decides
                ' whether the assembly or the part SaveAs is used.
                DesignElem = m_cIZAssElements.GetFirstChild
                Debug.Print(DesignElem.Name)
                'Occorre paurosamente salvare il file...
                If DesignElem.Type = interop.ValvaVik.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Dim ZAssy As interop.ValvaVik.IZAssembly
                    ZAssy = DesignElem
                    ZAssy.SaveAs(strHWDirectory & strHWDir & My.Resources.SN_FOLDER_IMPORTED & "\" & strName, False)
                Else
                    Dim ZPart As interop.ValvaVik.IZPart
                    ZPart = DesignElem
                    ZPart.SaveAs(strHWDirectory & strHWDir & My.Resources.SN_FOLDER_IMPORTED & "\" & strName, False)
                End If
                ' The caller gets only the imported folder name back, not the subfolder prefix
                ' used in the save path.
                strHWDir = My.Resources.SN_FOLDER_IMPORTED
                bOk = True
            End If

        Catch ex As Exception
            bOk = False
        End Try

        Return bOk

    End Function

    ''' <summary>
    ''' Searches each direct subfolder in order and stops at the first hit. Files lying directly in
    ''' strDirLibrary are never examined. Returns "" when nothing matches.
    ''' </summary>
    Public Shared Function SearchFileInHWLibrary(strDirLibrary As String, strName As String) As String
        Dim strRes As String = ""

        Dim cDirLib As New IO.DirectoryInfo(strDirLibrary)
        Dim aDirs = cDirLib.GetDirectories()
        Dim strDir As IO.DirectoryInfo
        For Each strDir In aDirs
            strRes = SearchFileInHWFolder(strDir, strName)
            If (strRes <> "") Then Exit For
        Next

        Return strRes
    End Function

    ''' <summary>
    ''' Subfolders are searched first. A later match among this folder's own files overwrites a
    ''' deeper match, so a shallower file takes precedence. The comparison is case-insensitive on
    ''' the whole file name, so strFName must include ".ics" to match.
    ''' </summary>
    Private Shared Function SearchFileInHWFolder(cDirInfo As DirectoryInfo, strFName As String) As String
        Dim strRes As String = ""

        Dim aDirs = cDirInfo.GetDirectories()
        Dim strDir As IO.DirectoryInfo

        'Cerchiamo in tutte le sottocartelle
        For Each strDir In aDirs
            strRes = Hardware.SearchFileInHWFolder(strDir, strFName)
            If (strRes <> "") Then Exit For
        Next

        'Cerchiamo anche nella dir corrente...
        'N.B. Il nome del fiel conterrà anche il sub-folder corrente perchè non escono tutti dalla stessa cartella
        Dim aFiles As FileInfo() = cDirInfo.GetFiles("*.ics")
        Dim strFile As FileInfo
        For Each strFile In aFiles
            If (strFile.Name.ToUpper = strFName.ToUpper) Then
                strRes = strFile.FullName
                Exit For
            End If
        Next


        Return strRes
    End Function


    ''' <summary>
    ''' Copies the expressions at positions 1 to 3 of the first parameters component into the ByRef
    ''' arguments. An argument is left untouched when its id is absent or the component list is
    ''' empty.
    ''' </summary>
    Private Sub BackupParams(ByRef strExprX As Object, ByRef strExprY As Object, ByRef strExprZ As Object)
        If (m_objAssElements.Components(EyeShapeComponentTypes.triParameters).Count > 0) Then
            Dim objPart = m_objAssElements.Components(EyeShapeComponentTypes.triParameters).Item(1)
            Dim nId As Long

            nId = objPart.GetParameterAt(1)
            If objPart.HasParameter(nId) Then
                strExprX = objPart.ParameterExpression(nId)
            End If

            nId = objPart.GetParameterAt(2)
            If objPart.HasParameter(nId) Then
                strExprY = objPart.ParameterExpression(nId)
            End If

            nId = objPart.GetParameterAt(3)
            If objPart.HasParameter(nId) Then
                strExprZ = objPart.ParameterExpression(nId)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Restores only non-empty values, so an empty backup keeps the current expression. The Object
    ''' arguments are compared with "" through late-bound string comparison.
    ''' </summary>
    Private Sub RestoreParams(strExprX As Object, strExprY As Object, strExprZ As Object)
        If (m_objAssElements.Components(EyeShapeComponentTypes.triParameters).Count > 0) Then
            Dim objPart = m_objAssElements.Components(EyeShapeComponentTypes.triParameters).Item(1)
            Dim nId As Long

            nId = objPart.GetParameterAt(1)
            If objPart.HasParameter(nId) Then
                If strExprX <> "" Then
                    objPart.ParameterExpression(nId) = strExprX
                End If
            End If

            nId = objPart.GetParameterAt(2)
            If objPart.HasParameter(nId) Then
                If strExprY <> "" Then
                    objPart.ParameterExpression(nId) = strExprY
                End If
            End If

            nId = objPart.GetParameterAt(3)
            If objPart.HasParameter(nId) Then
                If strExprZ <> "" Then
                    objPart.ParameterExpression(nId) = strExprZ
                End If
            End If

        End If
    End Sub


End Class
