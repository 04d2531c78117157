' Migrates a hardware library from one XML catalog to a layout with one folder per category. When
' both the schema file and the data file exist, each catalog row's model file is moved from the
' Models folder into a subfolder named by its Category. The row's text fields are then written as
' custom document properties on that file through a late-bound COM object. The catalog files are
' renamed with a V18 suffix, and any .ics files left at the Models root are moved into a subfolder
' for imported files.
Imports System.Reflection

Public Class ConvertLibrary

    ''' <summary>
    ''' Runs both stages in order and swallows each file operation that fails, so one bad file does
    ''' not abort the rest. A repeated call finds the catalog already renamed, skips the row
    ''' migration and only sweeps root .ics files.
    ''' </summary>
    Public Sub ConvertLibraryToVersion2017()

        'Library Folder
        Dim strLibraryFolder As String = Utils.GetLibraryFolder
        ' Adds a trailing separator so the relative Hardware paths below can be appended directly.
        If Not strLibraryFolder.EndsWith("\") Then
            strLibraryFolder += "\"
        End If

        'Models Folder
        Dim strModelsFolder As String = strLibraryFolder & "Hardware\Models\"

        'XSD file path
        Dim strXSDFilePath As String = strLibraryFolder & "Hardware\Data\Hardware.xsd"

        'Xml file path
        Dim strXmlFilePath As String = strLibraryFolder & "Hardware\Data\Hardware.xml"

        'Hardware data
        Dim dsHardware As New System.Data.DataSet

        If My.Computer.FileSystem.FileExists(strXSDFilePath) And My.Computer.FileSystem.FileExists(strXmlFilePath) Then

            ' The schema is read first, so table and column types come from the XSD rather than
            ' being inferred from the XML.
            dsHardware.ReadXmlSchema(strXSDFilePath)
            dsHardware.ReadXml(strXmlFilePath)

            'Loop in table
            For i = 0 To dsHardware.Tables("Hardware").Rows.Count - 1
                Dim dr As DataRow = dsHardware.Tables("Hardware").Rows(i)

                ' Empty (DBNull) values in these columns are read as empty strings, so a
                ' missing value does not stop the whole conversion.
                Dim strFileName As String = Convert.ToString(dr("FileName"))
                Dim strCategory As String = Convert.ToString(dr("Category"))
                Dim strCode As String = Convert.ToString(dr("Name"))
                Dim strPositionalParam As String = Convert.ToString(dr("PositionalParam"))
                Dim strUnitPrice As String = Convert.ToString(dr("UnitPrice"))
                Dim strDescription As String = Convert.ToString(dr("Description"))
                Dim strPartNumber As String = Convert.ToString(dr("PartNumber"))
                Dim strNotes As String = Convert.ToString(dr("Notes"))

                ' Category and FileName become path segments, so they are trimmed. The other
                ' fields are kept exactly as read.
                If strCategory <> "" Then strCategory = strCategory.Trim
                If strFileName <> "" Then strFileName = strFileName.Trim

                'Sposta il file nella cartella della categoria
                If My.Computer.FileSystem.FileExists(strModelsFolder & "\" & strFileName) Then
                    If Not IO.Directory.Exists(strModelsFolder & "\" & strCategory) Then
                        IO.Directory.CreateDirectory(strModelsFolder & "\" & strCategory)
                    End If
                    Try
                        ' A failed move, such as one where the destination already exists, is
                        ' ignored. The property step below still runs whenever the file is present
                        ' in the category folder.
                        IO.File.Move((strModelsFolder & "\" & strFileName), (strModelsFolder & "\" & strCategory & "\" & strFileName))
                    Catch ex As Exception
                    End Try
                End If

                ' Checking the category folder, not the move result, means files moved on an
                ' earlier run or already placed there still get their properties.
                If IO.File.Exists(strModelsFolder & "\" & strCategory & "\" & strFileName) Then
                    ' The COM object is only loaded when at least one of the five values is
                    ' non-empty. A row with all of them blank leaves the file untouched.
                    If strPositionalParam <> "" Or strUnitPrice <> "" Or strDescription <> "" Or strPartNumber <> "" Or strNotes <> "" Then

                        Dim strAppFolder As String = Utils.GetAppFolder
                        If Not strAppFolder.EndsWith("\") Then strAppFolder += "\"

                        ' The interop assembly is loaded by path from the application's bin
                        ' folder, and the object is created and called late-bound through Object,
                        ' which needs Option Strict Off.
                        Dim asmDSOFile As [Assembly] = [Assembly].LoadFrom(strAppFolder & "bin\Interop.Dsofile.dll")
                        Dim dso As Object
                        dso = asmDSOFile.CreateInstance("DSOFile.OleDocumentPropertiesClass")
                        dso.Open(strModelsFolder & "\" & strCategory & "\" & strFileName, False, 2)
                        Try
                            Dim cProperty As Object
                            ' Each value is added under a fixed property name. If any Add throws,
                            ' the remaining adds and the Save are skipped, but Finally still
                            ' closes the document.
                            cProperty = dso.CustomProperties.Add("GARDENIAPosParam", strPositionalParam)
                            cProperty = dso.CustomProperties.Add("GARDENIAUnitPrice", strUnitPrice)
                            cProperty = dso.CustomProperties.Add("GARDENIADescription", strDescription)
                            cProperty = dso.CustomProperties.Add("GARDENIAPartNumber", strPartNumber)
                            cProperty = dso.CustomProperties.Add("GARDENIANotes", strNotes)
                            dso.Save()
                        Catch ex As Exception
                        Finally
                            dso.Close()
                        End Try
                    End If
                End If

            Next

            'Rinomina i file vecchi
            Try
                ' The catalog is renamed rather than deleted, so its data is kept. Because the
                ' existence check at the top then fails, later runs skip the row migration.
                IO.File.Move(strXSDFilePath, (strLibraryFolder & "Hardware\Data\HardwareV18.xsd"))
            Catch ex As Exception
            End Try
            Try
                IO.File.Move(strXmlFilePath, (strLibraryFolder & "Hardware\Data\HardwareV18.xml"))
            Catch ex As Exception
            End Try
        End If

        'Sposta i file import
        If My.Computer.FileSystem.DirectoryExists(strModelsFolder) Then

            'Directory
            Dim dInfo As New IO.DirectoryInfo(strModelsFolder)

            If Not dInfo Is Nothing Then

                ' The outer Try covers listing the folder and creating the destination. Failures
                ' for single files are caught inside the loop, so one locked file does not stop
                ' the others.
                Try
                    'Get Files
                    Dim cFiles() As IO.FileInfo = dInfo.GetFiles("*.ics")

                    'Destination folder
                    Dim strDestinationFolder As String = My.Resources.SN_FOLDER_IMPORTED
                    ' The folder name comes from a resource string. GetFiles ran before the folder
                    ' is created and is not recursive, so only files at the Models root are moved.
                    If Not IO.Directory.Exists((strModelsFolder & "\" & strDestinationFolder)) Then
                        IO.Directory.CreateDirectory((strModelsFolder & "\" & strDestinationFolder))
                    End If

                    For i As Integer = 0 To cFiles.Length - 1
                        Dim cFileInfo As IO.FileInfo = cFiles(i)
                        Try
                            IO.File.Move((cFileInfo.FullName), (strModelsFolder & "\" & strDestinationFolder & "\" & cFileInfo.Name))
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                End Try

            End If

        End If

    End Sub


End Class
