Module DataUtils


    ''' <summary>
    ''' Lists the category subfolders for a material kind, always after a leading standard entry.
    ''' </summary>
    Public Function populateComboMaterialCategories(cCombo As Windows.Forms.ComboBox, iMaterialType As Integer) As Boolean
        ' The result starts as True, so a missing folder or an unknown kind still returns True,
        ' with only the standard entry listed.
        populateComboMaterialCategories = True

        'Pulisce eventuali elementi inseriti in precedenza
        cCombo.Items.Clear()


        ' The standard entry is added before any folder is checked, so it sits at index 0 in every
        ' outcome, including an unknown kind or a failed listing, and category names start at
        ' index 1. Clearing first means that calling this again for another kind replaces the list
        ' instead of appending to it.
        cCombo.Items.Add(My.Resources.SN_STANDARD)

        ' GetPanelFolder gives the catalogue root that every function in this module builds its
        ' paths on; the four kind folders sit directly beneath it.
        Dim strFolder As String = GetPanelFolder()
        ' The trailing backslash lets the folder names below be appended directly.
        If Not strFolder.EndsWith("\") Then strFolder += "\"
        ' Starts empty so that a kind outside 0 to 3 keeps an empty path, which DirectoryExists
        ' reports as absent.
        Dim strMaterialFolder As String = ""
        ' Kinds are 0 Materials, 1 Curved, 2 Borders and 3 Covers. Any other value leaves the path
        ' empty, so no folder is found.
        If iMaterialType = 0 Then
            ' Example: for kind 0 the folder searched is "<root>\Materials\", and each of its
            ' subfolders becomes a category that the Materials functions below take as
            ' strMaterialCategory.
            strMaterialFolder = strFolder + "Materials\"
        ElseIf iMaterialType = 1 Then
            strMaterialFolder = strFolder + "Curved\"
        ElseIf iMaterialType = 2 Then
            strMaterialFolder = strFolder + "Borders\"
        ElseIf iMaterialType = 3 Then
            strMaterialFolder = strFolder + "Covers\"
        End If
        ' A missing kind folder is not treated as an error: the list keeps only the standard entry
        ' and the result stays True.
        If My.Computer.FileSystem.DirectoryExists(strMaterialFolder) Then
            Try
                'Identifica tutte le cartelle
                Dim dirInfo As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(strMaterialFolder)
                ' Only the direct subfolders are taken, and each folder name is a category.
                Dim dirDirs() As IO.DirectoryInfo = dirInfo.GetDirectories()
                Dim dirDir As IO.DirectoryInfo

                'Analizza ciascuna cartella
                For Each dirDir In dirDirs
                    ' A failure on one item marks the result False, but the remaining folders are
                    ' still added.
                    Try
                        ' Only the folder name is listed, not its path; the per-file functions
                        ' take it back as strMaterialCategory and append a backslash to it.
                        ' GetDirectories promises no order, so the list order is whatever the file
                        ' system returns.
                        cCombo.Items.Add(dirDir.Name)
                    Catch ex As Exception
                        populateComboMaterialCategories = False
                    End Try
                Next

            Catch ex As Exception
                ' Reached when the folder cannot be listed, for example when access is denied
                ' between the existence check and GetDirectories; the standard entry remains and
                ' no category is listed.
                populateComboMaterialCategories = False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Lists the .dat files of Materials\&lt;category&gt; by name, without the extension. An empty
    ''' category lists the files lying directly in Materials\. Returns True only when at least one
    ''' file is added; a missing folder or an empty one returns False.
    ''' </summary>
    Public Function populateComboMaterials(strMaterialCategory As String, cCombo As Infragistics.Win.UltraWinEditors.UltraComboEditor) As Boolean
        'Pulisce eventuali elementi inseriti in precedenza
        cCombo.Items.Clear()
        ' Index 0 is an empty entry, so the first material is at index 1.
        cCombo.Items.Add("")

        ' An empty category selects the kind folder itself; a named one such as "Oak" becomes
        ' "Oak\" so it can be joined to the folder path with no further separator.
        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        ' Same root handling as in populateComboMaterialCategories, so a root given with or
        ' without a trailing backslash yields the same paths.
        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"
        ' Example: category "Oak" gives "<root>\Materials\Oak\"; an empty category gives
        ' "<root>\Materials\".
        Dim strMaterialFolder As String = strFolder + "Materials\" + strMaterialCategory
        ' When the folder does not exist nothing is assigned to the result, so the function
        ' returns False and the combo holds only its empty entry.
        If My.Computer.FileSystem.DirectoryExists(strMaterialFolder) Then
            Dim startDirInfo As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(strMaterialFolder)
            If Not startDirInfo Is Nothing Then
                Try
                    'Cerca tutti i file del materiale
                    Dim fileInfoColl() As System.IO.FileInfo = startDirInfo.GetFiles("*.dat")
                    For i = 0 To fileInfoColl.Length - 1 Step 1
                        Dim fileInfo As System.IO.FileInfo = fileInfoColl(i)
                        Dim id As String = fileInfo.Name
                        ' Only the last extension is removed, so "a.dat.dat" is listed as
                        ' "a.dat".
                        id = System.IO.Path.GetFileNameWithoutExtension(id)
                        ' The listed text is the bare file name; the reading functions take it
                        ' back as strMaterialFile and add ".dat" to rebuild the path, so the text
                        ' must match the name on disk.
                        cCombo.Items.Add(id)
                        ' Set on each file rather than once after the loop, so the result turns
                        ' True as soon as one file is added and stays True unless a later
                        ' exception resets it.
                        populateComboMaterials = True
                    Next
                Catch ex As Exception
                    ' Files added before the exception stay in the combo while the result is
                    ' False, so False does not mean the list is empty.
                    populateComboMaterials = False
                End Try
            End If
        End If
    End Function

    ''' <summary>
    ''' Lists the .dat files of Curved\&lt;category&gt; by name without extension, after an empty
    ''' entry at index 0. As with Materials, the result is True only when at least one file was
    ''' added; a missing or empty folder leaves only the blank entry and returns False.
    ''' </summary>
    Public Function populateComboCurvedMaterials(strMaterialCategory As String, cCombo As Infragistics.Win.UltraWinEditors.UltraComboEditor) As Boolean
        'Pulisce eventuali elementi inseriti in precedenza
        cCombo.Items.Clear()
        cCombo.Items.Add("")

        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"
        ' Only the kind folder differs from the Materials listing; the names listed here are the
        ' ones populateComboCurvedTypes, populateComboCurvedS and the Curved overloads take as
        ' strMaterialFile.
        Dim strMaterialFolder As String = strFolder + "Curved\" + strMaterialCategory
        If My.Computer.FileSystem.DirectoryExists(strMaterialFolder) Then
            Dim startDirInfo As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(strMaterialFolder)
            If Not startDirInfo Is Nothing Then
                Try
                    'Cerca tutti i file del materiale
                    Dim fileInfoColl() As System.IO.FileInfo = startDirInfo.GetFiles("*.dat")
                    For i = 0 To fileInfoColl.Length - 1 Step 1
                        Dim fileInfo As System.IO.FileInfo = fileInfoColl(i)
                        Dim id As String = fileInfo.Name
                        id = System.IO.Path.GetFileNameWithoutExtension(id)
                        cCombo.Items.Add(id)
                        populateComboCurvedMaterials = True
                    Next
                Catch ex As Exception
                    populateComboCurvedMaterials = False
                End Try
            End If
        End If
    End Function

    ''' <summary>
    ''' Lists the .dat files of Covers\&lt;category&gt; after an empty entry and the remove entry,
    ''' so the first file is at index 2. True needs at least one file; a missing or empty folder
    ''' returns False yet still leaves both fixed entries in the list.
    ''' </summary>
    Public Function populateComboMaterialsCover(strMaterialCategory As String, cCombo As Infragistics.Win.UltraWinEditors.UltraComboEditor) As Boolean
        'Pulisce eventuali elementi inseriti in precedenza
        cCombo.Items.Clear()
        cCombo.Items.Add("")
        ' Index 1 is the remove entry, so cover files start at index 2.
        cCombo.Items.Add(My.Resources.SN_REMOVEMATERIAL)

        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"
        ' The names listed are the strMaterialFile values that the cover functions below look up
        ' in this same folder.
        Dim strMaterialFolder As String = strFolder + "Covers\" + strMaterialCategory
        If My.Computer.FileSystem.DirectoryExists(strMaterialFolder) Then
            Dim startDirInfo As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(strMaterialFolder)
            If Not startDirInfo Is Nothing Then
                Try
                    'Cerca tutti i file del materiale
                    Dim fileInfoColl() As System.IO.FileInfo = startDirInfo.GetFiles("*.dat")
                    For i = 0 To fileInfoColl.Length - 1 Step 1
                        Dim fileInfo As System.IO.FileInfo = fileInfoColl(i)
                        Dim id As String = fileInfo.Name
                        id = System.IO.Path.GetFileNameWithoutExtension(id)
                        cCombo.Items.Add(id)
                        populateComboMaterialsCover = True
                    Next
                Catch ex As Exception
                    ' An exception keeps the two fixed entries and any files already added, with
                    ' the result False.
                    populateComboMaterialsCover = False
                End Try
            End If
        End If
    End Function

    ''' <summary>
    ''' Same as the cover listing but for Borders\&lt;category&gt;: empty entry, remove entry, then
    ''' file names from index 2, with True only when a file was added.
    ''' </summary>
    Public Function populateComboMaterialsBorder(strMaterialCategory As String, cCombo As Infragistics.Win.UltraWinEditors.UltraComboEditor) As Boolean
        'Pulisce eventuali elementi inseriti in precedenza
        cCombo.Items.Clear()
        cCombo.Items.Add("")
        ' Index 1 is the remove entry, so border files start at index 2.
        cCombo.Items.Add(My.Resources.SN_REMOVEMATERIAL)

        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"
        ' The border reading functions resolve the chosen name against this same folder.
        Dim strMaterialFolder As String = strFolder + "Borders\" + strMaterialCategory
        If My.Computer.FileSystem.DirectoryExists(strMaterialFolder) Then
            Dim startDirInfo As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(strMaterialFolder)
            If Not startDirInfo Is Nothing Then
                Try
                    'Cerca tutti i file del materiale
                    Dim fileInfoColl() As System.IO.FileInfo = startDirInfo.GetFiles("*.dat")
                    For i = 0 To fileInfoColl.Length - 1 Step 1
                        Dim fileInfo As System.IO.FileInfo = fileInfoColl(i)
                        Dim id As String = fileInfo.Name
                        id = System.IO.Path.GetFileNameWithoutExtension(id)
                        cCombo.Items.Add(id)
                        populateComboMaterialsBorder = True
                    Next
                Catch ex As Exception
                    populateComboMaterialsBorder = False
                End Try
            End If
        End If
    End Function

    Public Function populateComboCurvedTypes(strMaterialCategory As String, strMaterialFile As String, cCombo As Infragistics.Win.UltraWinEditors.UltraComboEditor) As Boolean
        'Pulisce eventuali elementi inseriti in precedenza
        cCombo.Items.Clear()

        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"

        Dim strFolderCurved As String = strFolder + "Curved\" + strMaterialCategory
        ' Example: category "Arc" and file "Pine" give "<root>\Curved\Arc\Pine.dat". The file name
        ' is used as given, so it has to match a name listed by populateComboCurvedMaterials.
        Dim strMaterialCurved As String = strFolderCurved & strMaterialFile & ".dat"
        If My.Computer.FileSystem.FileExists(strMaterialCurved) Then
            Try
                Dim oStreamReader As System.IO.StreamReader
                ' Encoding.Default is the system ANSI code page on .NET Framework, so catalogue
                ' files must be saved in that code page; text saved in another encoding is read as
                ' different characters.
                oStreamReader = New System.IO.StreamReader(strMaterialCurved, System.Text.Encoding.Default)

                Dim lineTXT As String
                ' Rows are split only on ';'; a comma stays inside its field.
                Dim sSeparator1() As Char = {";"c}

                ' The scan skips every line until one starting with "[Types]"; the header must
                ' begin at column 0 because the raw, untrimmed line is tested.
                Do
                    lineTXT = oStreamReader.ReadLine
                    If Not lineTXT Is Nothing Then
                        'Effettua il parsing della linea appena letta
                        If lineTXT.StartsWith("[Types]") Then
                            Do
                                ' At end of file ReadLine gives Nothing, which the If operator
                                ' turns into "", so the end of the file takes the blank-line
                                ' branch and closes the list just as a blank line would.
                                lineTXT = If(oStreamReader.ReadLine, "").Trim
                                If Not lineTXT Is Nothing Then
                                    ' A '#' comment line ends the list instead of being skipped,
                                    ' just as a blank line or the next header does.
                                    If Not lineTXT.StartsWith("#") And Not lineTXT.StartsWith("[") Then
                                        If lineTXT.Trim <> "" Then
                                            Dim strArrayType() As String
                                            ' StringSplitOptions.None keeps empty fields, so
                                            ' "A;;x" has three fields, and a row with no ';' is
                                            ' one field holding the whole line, which is then
                                            ' listed as a type name.
                                            strArrayType = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                            ' Only field 0, the type name, is listed. Duplicate
                                            ' names are listed again in file order.
                                            cCombo.Items.Add(strArrayType(0))
                                        Else
                                            ' Clearing lineTXT also ends the outer loop, so only
                                            ' the first [Types] section is read.
                                            lineTXT = Nothing
                                            Exit Do
                                        End If
                                    Else
                                        lineTXT = Nothing
                                        Exit Do
                                    End If
                                Else
                                    lineTXT = Nothing
                                    Exit Do
                                End If
                            Loop Until lineTXT Is Nothing
                        End If
                    End If
                Loop Until lineTXT Is Nothing
                ' With no [Types] header the outer loop runs to the end of the file before the
                ' reader is closed here.
                oStreamReader.Close()

                ' True once the file has been read, even when it has no [Types] section and the
                ' list stays empty.
                populateComboCurvedTypes = True
            Catch ex As Exception
                ' An error while reading leaves any types already added in the list and returns
                ' False.
                populateComboCurvedTypes = False
            End Try
        End If
    End Function

    Public Function populateComboTypes(strMaterialCategory As String, strMaterialFile As String, cCombo As Infragistics.Win.UltraWinEditors.UltraComboEditor) As Boolean
        'Pulisce eventuali elementi inseriti in precedenza
        cCombo.Items.Clear()

        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"

        Dim strFolderMaterial As String = strFolder + "Materials\" + strMaterialCategory
        ' Example: an empty category and file "Oak" give "<root>\Materials\Oak.dat".
        Dim strMaterial As String = strFolderMaterial & strMaterialFile & ".dat"
        If My.Computer.FileSystem.FileExists(strMaterial) Then
            Try
                Dim oStreamReader As System.IO.StreamReader
                oStreamReader = New System.IO.StreamReader(strMaterial, System.Text.Encoding.Default)

                Dim lineTXT As String
                Dim sSeparator1() As Char = {";"c}

                Do
                    lineTXT = oStreamReader.ReadLine
                    If Not lineTXT Is Nothing Then
                        'Effettua il parsing della linea appena letta
                        If lineTXT.StartsWith("[Types]") Then
                            Do
                                ' Trimming before the tests means an indented '#' or '[' also ends
                                ' the list, unlike the oversize rows in populatePanelInformations,
                                ' which are tested untrimmed.
                                lineTXT = If(oStreamReader.ReadLine, "").Trim
                                If Not lineTXT Is Nothing Then
                                    If Not lineTXT.StartsWith("#") And Not lineTXT.StartsWith("[") Then
                                        If lineTXT.Trim <> "" Then
                                            Dim strArrayType() As String
                                            strArrayType = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                            ' Field 0 is added as split, without its own trim, so
                                            ' the listed text keeps any space written before the
                                            ' ';'.
                                            cCombo.Items.Add(strArrayType(0))
                                        Else
                                            lineTXT = Nothing
                                            Exit Do
                                        End If
                                    Else
                                        lineTXT = Nothing
                                        Exit Do
                                    End If
                                Else
                                    lineTXT = Nothing
                                    Exit Do
                                End If
                            Loop Until lineTXT Is Nothing
                        End If
                    End If
                Loop Until lineTXT Is Nothing
                oStreamReader.Close()

                ' True means the file was read to the end, not that any type was found.
                populateComboTypes = True
            Catch ex As Exception
                populateComboTypes = False
            End Try
        End If
    End Function

    Public Function populateComboTypesCover(strMaterialCategory As String, strMaterialFile As String, cCombo As Infragistics.Win.UltraWinEditors.UltraComboEditor) As Boolean
        'Pulisce eventuali elementi inseriti in precedenza
        cCombo.Items.Clear()

        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"

        Dim strFolderMaterial As String = strFolder + "Covers\" + strMaterialCategory
        ' Example: category "Glass" and file "Clear" give "<root>\Covers\Glass\Clear.dat".
        Dim strMaterial As String = strFolderMaterial & strMaterialFile & ".dat"
        If My.Computer.FileSystem.FileExists(strMaterial) Then
            Try
                Dim oStreamReader As System.IO.StreamReader
                oStreamReader = New System.IO.StreamReader(strMaterial, System.Text.Encoding.Default)

                Dim lineTXT As String
                Dim sSeparator1() As Char = {";"c}

                Do
                    lineTXT = oStreamReader.ReadLine
                    If Not lineTXT Is Nothing Then
                        'Effettua il parsing della linea appena letta
                        If lineTXT.StartsWith("[Types]") Then
                            Do
                                lineTXT = If(oStreamReader.ReadLine, "").Trim
                                If Not lineTXT Is Nothing Then
                                    If Not lineTXT.StartsWith("#") And Not lineTXT.StartsWith("[") Then
                                        If lineTXT.Trim <> "" Then
                                            Dim strArrayType() As String
                                            strArrayType = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                            ' Only the name is shown for covers; the other fields
                                            ' on the row are read by GetCoverTextureByMaterialType
                                            ' and populateCoverInformations.
                                            cCombo.Items.Add(strArrayType(0))
                                        Else
                                            lineTXT = Nothing
                                            Exit Do
                                        End If
                                    Else
                                        lineTXT = Nothing
                                        Exit Do
                                    End If
                                Else
                                    lineTXT = Nothing
                                    Exit Do
                                End If
                            Loop Until lineTXT Is Nothing
                        End If
                    End If
                Loop Until lineTXT Is Nothing
                oStreamReader.Close()

                ' As in the other type lists, reaching this line returns True whether or not any
                ' rows were found.
                populateComboTypesCover = True
            Catch ex As Exception
                populateComboTypesCover = False
            End Try
        End If
    End Function

    Public Function populateComboTypesBorder(strMaterialCategory As String, strMaterialFile As String, cCombo As Infragistics.Win.UltraWinEditors.UltraComboEditor) As Boolean
        'Pulisce eventuali elementi inseriti in precedenza
        cCombo.Items.Clear()

        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"

        Dim strFolderMaterial As String = strFolder + "Borders\" + strMaterialCategory
        Dim strMaterial As String = strFolderMaterial & strMaterialFile & ".dat"
        If My.Computer.FileSystem.FileExists(strMaterial) Then
            Try
                Dim oStreamReader As System.IO.StreamReader
                oStreamReader = New System.IO.StreamReader(strMaterial, System.Text.Encoding.Default)

                Dim lineTXT As String
                Dim sSeparator1() As Char = {";"c}

                Do
                    lineTXT = oStreamReader.ReadLine
                    If Not lineTXT Is Nothing Then
                        'Effettua il parsing della linea appena letta
                        If lineTXT.StartsWith("[Types]") Then
                            Do
                                lineTXT = If(oStreamReader.ReadLine, "").Trim
                                If Not lineTXT Is Nothing Then
                                    If Not lineTXT.StartsWith("#") And Not lineTXT.StartsWith("[") Then
                                        If lineTXT.Trim <> "" Then
                                            Dim strArrayType() As String
                                            strArrayType = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                            ' When a fourth field is present the text shown
                                            ' becomes "name | field 3". Example: "A;t;50;X" shows
                                            ' "A | X", so the item text then differs from the type
                                            ' name itself.
                                            Dim strTypeDescr = strArrayType(0)
                                            ' Length > 3 means four or more fields; an empty
                                            ' fourth field, as in "A;t;50;", leaves just the name.
                                            If strArrayType.Length > 3 Then
                                                Dim stTy As String = strArrayType(3)
                                                If stTy <> "" Then
                                                    strTypeDescr = strTypeDescr + " | " + stTy
                                                End If
                                            End If
                                            ' With a suffix the item text no longer equals field
                                            ' 0, which is what GetBorderTextureByMaterialType and
                                            ' populateBorderInformations compare against
                                            ' MaterialType.
                                            cCombo.Items.Add(strTypeDescr)
                                        Else
                                            lineTXT = Nothing
                                            Exit Do
                                        End If
                                    Else
                                        lineTXT = Nothing
                                        Exit Do
                                    End If
                                Else
                                    lineTXT = Nothing
                                    Exit Do
                                End If
                            Loop Until lineTXT Is Nothing
                        End If
                    End If
                Loop Until lineTXT Is Nothing
                oStreamReader.Close()

                populateComboTypesBorder = True
            Catch ex As Exception
                populateComboTypesBorder = False
            End Try
        End If
    End Function

    Public Function populateComboCurvedS(strMaterialCategory As String, strMaterialFile As String, cComboS As System.Windows.Forms.ComboBox) As Boolean
        'Pulisce eventuali elementi inseriti in precedenza
        cComboS.Items.Clear()

        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"

        Dim strFolderCurved As String = strFolder + "Curved\" + strMaterialCategory
        ' Example: category "Arc" and file "Pine" give "<root>\Curved\Arc\Pine.dat", the same file
        ' populateComboCurvedTypes reads.
        Dim strMaterialCurved As String = strFolderCurved & strMaterialFile & ".dat"
        If My.Computer.FileSystem.FileExists(strMaterialCurved) Then
            Try
                Dim oStreamReader As System.IO.StreamReader
                oStreamReader = New System.IO.StreamReader(strMaterialCurved, System.Text.Encoding.Default)

                Dim lineTXT As String
                Dim sSeparator1() As Char = {";"c}
                Dim SeparatorsVal() As String
                ' s holds the number parsed from each field only to test that it is positive; the
                ' listed text comes from the field itself, not from s.
                Dim s As Double

                Do
                    ' Each outer pass reads one raw line, so "[S]" must start at column 0 to be
                    ' recognised.
                    lineTXT = oStreamReader.ReadLine
                    If Not lineTXT Is Nothing Then
                        'Effettua il parsing della linea appena letta
                        If lineTXT.StartsWith("[S]") Then
                            ' Only the single line right after the header is read; it holds all
                            ' values separated by ';'.
                            lineTXT = oStreamReader.ReadLine.Trim
                            ' If [S] is the last line, ReadLine returns Nothing and Trim raises
                            ' before this test, so the call returns False from the Catch. A blank
                            ' line after [S] splits into one empty field, lists nothing, and still
                            ' returns True.
                            If Not lineTXT Is Nothing Then
                                SeparatorsVal = lineTXT.Split(sSeparator1, StringSplitOptions.None)
                                ' The loop visits every field, empty ones included; "18;;22" lists
                                ' "18" and "22" because the empty field reads as 0.
                                For iSeparator = 0 To SeparatorsVal.Length - 1 Step 1
                                    ' Commas become dots because Val reads only '.' as the decimal
                                    ' point. Example: "18;22,5;0;x" lists "18" and "22.5"; 0 and
                                    ' "x" give 0 and are dropped.
                                    s = Val(SeparatorsVal(iSeparator).Replace(",", "."))
                                    ' Negative values are dropped as well, for example "-5".
                                    If s > 0 Then
                                        ' The text is trimmed after the comma swap, so " 22,5 " is
                                        ' listed as "22.5". Text after the number is kept: "18mm"
                                        ' parses to 18 and is listed as "18mm".
                                        cComboS.Items.Add(SeparatorsVal(iSeparator).Replace(",", ".").Trim)
                                    End If
                                Next

                                ' True once an [S] line has been read. Scanning continues, so a
                                ' second [S] section would append more values.
                                populateComboCurvedS = True
                            End If
                        End If
                    End If

                Loop Until lineTXT Is Nothing
                ' Without an [S] header the result is never set, so a file lacking [S] returns
                ' False even though it was read without error.
                oStreamReader.Close()
            Catch ex As Exception
                populateComboCurvedS = False
            End Try
        End If
    End Function

    Public Function populateComboDimensionsS(strMaterialCategory As String, strMaterialFile As String, cComboS As System.Windows.Forms.ComboBox) As Boolean
        'Pulisce eventuali elementi inseriti in precedenza
        cComboS.Items.Clear()

        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"

        Dim strFolderMaterial As String = strFolder + "Materials\" + strMaterialCategory
        ' Example: category "Oak" and file "Board" give "<root>\Materials\Oak\Board.dat".
        Dim strMaterial As String = strFolderMaterial & strMaterialFile & ".dat"
        If My.Computer.FileSystem.FileExists(strMaterial) Then
            Try
                Dim oStreamReader As System.IO.StreamReader
                oStreamReader = New System.IO.StreamReader(strMaterial, System.Text.Encoding.Default)

                Dim lineTXT As String
                Dim sSeparator1() As Char = {";"c}
                Dim SeparatorsVal() As String
                Dim s As Double

                Do
                    lineTXT = oStreamReader.ReadLine
                    If Not lineTXT Is Nothing Then
                        'Effettua il parsing della linea appena letta
                        If lineTXT.StartsWith("[S]") Then
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                SeparatorsVal = lineTXT.Split(sSeparator1, StringSplitOptions.None)
                                For iSeparator = 0 To SeparatorsVal.Length - 1 Step 1
                                    s = Val(SeparatorsVal(iSeparator).Replace(",", "."))
                                    If s > 0 Then
                                        ' Example: "4;6,5;8" lists "4", "6.5" and "8"; the order
                                        ' in the file is kept and repeated values are listed
                                        ' again.
                                        cComboS.Items.Add(SeparatorsVal(iSeparator).Replace(",", ".").Trim)
                                    End If
                                Next

                                ' Set inside the [S] branch, so only a file that has the header
                                ' returns True.
                                populateComboDimensionsS = True
                            End If
                        End If
                    End If

                Loop Until lineTXT Is Nothing
                oStreamReader.Close()
            Catch ex As Exception
                populateComboDimensionsS = False
            End Try
        End If
    End Function

    Public Function populateComboCoverS(strMaterialCategory As String, strMaterialFile As String, cComboS As System.Windows.Forms.ComboBox) As Boolean
        'Pulisce eventuali elementi inseriti in precedenza
        cComboS.Items.Clear()

        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"

        Dim strFolderMaterial As String = strFolder + "Covers\" + strMaterialCategory
        ' The path is built from the same category and file names that populateComboMaterialsCover
        ' lists.
        Dim strMaterial As String = strFolderMaterial & strMaterialFile & ".dat"
        If My.Computer.FileSystem.FileExists(strMaterial) Then
            Try
                Dim oStreamReader As System.IO.StreamReader
                oStreamReader = New System.IO.StreamReader(strMaterial, System.Text.Encoding.Default)

                Dim lineTXT As String
                Dim sSeparator1() As Char = {";"c}
                Dim SeparatorsVal() As String
                Dim s As Double

                Do
                    lineTXT = oStreamReader.ReadLine
                    If Not lineTXT Is Nothing Then
                        'Effettua il parsing della linea appena letta
                        If lineTXT.StartsWith("[S]") Then
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                SeparatorsVal = lineTXT.Split(sSeparator1, StringSplitOptions.None)
                                For iSeparator = 0 To SeparatorsVal.Length - 1 Step 1
                                    s = Val(SeparatorsVal(iSeparator).Replace(",", "."))
                                    If s > 0 Then
                                        ' Values are added in file order with no sorting, so "5;5"
                                        ' lists "5" twice.
                                        cComboS.Items.Add(SeparatorsVal(iSeparator).Replace(",", ".").Trim)
                                    End If
                                Next

                                populateComboCoverS = True
                            End If
                        End If
                    End If

                Loop Until lineTXT Is Nothing
                oStreamReader.Close()
            Catch ex As Exception
                populateComboCoverS = False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Lists the positive values of a border file, but from the line after "[SB]" rather than
    ''' "[S]"; a border file that has only an [S] section lists nothing and returns False.
    ''' </summary>
    Public Function populateComboBorderS(strMaterialCategory As String, strMaterialFile As String, cComboS As System.Windows.Forms.ComboBox) As Boolean
        'Pulisce eventuali elementi inseriti in precedenza
        cComboS.Items.Clear()

        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"

        Dim strFolderMaterial As String = strFolder + "Borders\" + strMaterialCategory
        ' The path is built from the same category and file names that
        ' populateComboMaterialsBorder lists.
        Dim strMaterial As String = strFolderMaterial & strMaterialFile & ".dat"
        If My.Computer.FileSystem.FileExists(strMaterial) Then
            Try
                Dim oStreamReader As System.IO.StreamReader
                oStreamReader = New System.IO.StreamReader(strMaterial, System.Text.Encoding.Default)

                Dim lineTXT As String
                Dim sSeparator1() As Char = {";"c}
                Dim SeparatorsVal() As String
                Dim s As Double

                Do
                    ' The header test uses "[SB]"; a "[S]" line does not match it, because its
                    ' third character differs.
                    lineTXT = oStreamReader.ReadLine
                    If Not lineTXT Is Nothing Then
                        'Effettua il parsing della linea appena letta
                        If lineTXT.StartsWith("[SB]") Then
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                SeparatorsVal = lineTXT.Split(sSeparator1, StringSplitOptions.None)
                                For iSeparator = 0 To SeparatorsVal.Length - 1 Step 1
                                    s = Val(SeparatorsVal(iSeparator).Replace(",", "."))
                                    If s > 0 Then
                                        ' Example: "0,8;1,2" lists "0.8" and "1.2".
                                        cComboS.Items.Add(SeparatorsVal(iSeparator).Replace(",", ".").Trim)
                                    End If
                                Next

                                populateComboBorderS = True
                            End If
                        End If
                    End If

                Loop Until lineTXT Is Nothing
                oStreamReader.Close()
            Catch ex As Exception
                populateComboBorderS = False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Sets Texture and Transparency of cPanel for its MaterialType from the [Types] section.
    ''' Returns True only when a row matches.
    ''' </summary>
    Public Function GetPanelTextureByMaterialType(ByVal strMaterialCategory As String, ByVal strMaterialFile As String, ByVal cPanel As GARDENIAPannello.Pannello) As Boolean
        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"

        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolderMaterial As String = strFolder + "Materials\" + strMaterialCategory
        ' Only Materials\ is searched for a Pannello. Example: category "Oak" and file "Board"
        ' give "<root>\Materials\Oak\Board.dat".
        Dim strMaterial As String = strFolderMaterial & strMaterialFile & ".dat"
        ' A missing file returns False and leaves Texture and Transparency as they were, since the
        ' reset below happens only once the file is open.
        If My.Computer.FileSystem.FileExists(strMaterial) Then
            Try
                Dim oStreamReader As System.IO.StreamReader
                oStreamReader = New System.IO.StreamReader(strMaterial, System.Text.Encoding.Default)

                Dim lineTXT As String
                Dim sSeparator1() As Char
                sSeparator1 = {";"c}

                ' Reset first, so a type missing from the file ends with no texture and
                ' transparency 100 instead of the values of the previous material.
                cPanel.Texture = ""
                cPanel.Transparency = 100

                'Cerca la tipologia del materiale indicato
                Do
                    ' The outer loop skips to the first "[Types]" header at column 0; lines of
                    ' other sections are ignored here.
                    lineTXT = oStreamReader.ReadLine
                    If Not lineTXT Is Nothing Then
                        'Effettua il parsing della linea appena letta
                        If lineTXT.StartsWith("[Types]") Then
                            Do
                                ' End of file becomes "" here and takes the blank-line exit below,
                                ' so a list that runs to the end of the file ends as if a blank
                                ' line followed it.
                                lineTXT = If(oStreamReader.ReadLine, "").Trim
                                If Not lineTXT Is Nothing Then
                                    ' A blank line ends the list. '#' lines are not skipped here;
                                    ' they simply fail to match.
                                    If lineTXT <> "" Then
                                        Dim strArrayType() As String
                                        ' The row is split after the whole line was trimmed, and
                                        ' field 0 is trimmed again before the comparison, so "T1 ;
                                        ' a.png" still matches "T1" and gives Texture "a.png".
                                        strArrayType = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                        ' A row with no ';' is a single field and can never match,
                                        ' so a bare type name in the list is passed over.
                                        If strArrayType.Length > 1 Then
                                            If cPanel.MaterialType = strArrayType(0).Trim Then
                                                ' Accepted rows are "type;texture;transparency" and
                                                ' "type;texture". A row with four or more fields
                                                ' matches the type but is passed over, and the
                                                ' search goes on.
                                                If strArrayType.Length = 3 Then
                                                    cPanel.Texture = strArrayType(1).Trim
                                                    ' Val reads the leading number, so "60" and " 60 "
                                                    ' both give 60, and a non-numeric field gives 0.
                                                    cPanel.Transparency = Val(strArrayType(2))

                                                    oStreamReader.Close()
                                                    ' The result becomes True only in these two
                                                    ' branches; a file without a matching row keeps the
                                                    ' reset Texture "" and Transparency 100 and returns
                                                    ' False.
                                                    GetPanelTextureByMaterialType = True

                                                    Exit Do
                                                ElseIf strArrayType.Length = 2 Then
                                                    cPanel.Texture = strArrayType(1).Trim
                                                    oStreamReader.Close()
                                                    GetPanelTextureByMaterialType = True

                                                    Exit Do
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' A blank line leaves only the inner loop; the outer loop
                                        ' keeps scanning, so a later [Types] header is searched as
                                        ' well.
                                        Exit Do
                                    End If
                                Else
                                    Exit Do
                                End If
                            Loop Until lineTXT Is Nothing
                        End If
                    End If

                Loop Until lineTXT Is Nothing

                ' Reached when no row matched, with the result still False. Read errors are
                ' swallowed by the empty Catch, and the result is whatever was assigned before the
                ' error.
                oStreamReader.Close()
            Catch ex As Exception
            End Try
        End If
    End Function

    ''' <summary>
    ''' Sets Texture of cPanel for its MaterialType from the [Types] section of the Materials file.
    ''' Transparency is reset to 100 first.
    ''' </summary>
    Public Function GetPanelTextureByMaterialType(ByVal strMaterialCategory As String, ByVal strMaterialFile As String, ByVal cPanel As GARDENIAPannello.Generic) As Boolean
        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"

        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolderMaterial As String = strFolder + "Materials\" + strMaterialCategory
        Dim strMaterial As String = strFolderMaterial & strMaterialFile & ".dat"
        If My.Computer.FileSystem.FileExists(strMaterial) Then
            Try
                Dim oStreamReader As System.IO.StreamReader
                oStreamReader = New System.IO.StreamReader(strMaterial, System.Text.Encoding.Default)

                Dim lineTXT As String
                Dim sSeparator1() As Char
                sSeparator1 = {";"c}

                ' Resetting before the scan means an unmatched type ends with no texture instead
                ' of one kept from an earlier call.
                cPanel.Texture = ""
                cPanel.Transparency = 100

                'Cerca la tipologia del materiale indicato
                Do
                    lineTXT = oStreamReader.ReadLine
                    If Not lineTXT Is Nothing Then
                        'Effettua il parsing della linea appena letta
                        If lineTXT.StartsWith("[Types]") Then
                            Do
                                lineTXT = If(oStreamReader.ReadLine, "").Trim
                                If Not lineTXT Is Nothing Then
                                    If lineTXT <> "" Then
                                        Dim strArrayType() As String
                                        strArrayType = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                        If strArrayType.Length > 1 Then
                                            ' Field 0 is trimmed before the comparison, so spaces
                                            ' around the type name in the file do not prevent a
                                            ' match.
                                            If cPanel.MaterialType = strArrayType(0).Trim Then
                                                Dim sPatternTexture As String
                                                sPatternTexture = strArrayType(1).Trim
                                                ' The texture and, when present, field 2 are joined
                                                ' back into one string and split again. Field 1
                                                ' holds no ';' after the first split, so the result
                                                ' has two parts when the row has three or more
                                                ' fields and one otherwise. Example: "T;a.png;40;x"
                                                ' gives Texture "a.png" and Transparency 40, while
                                                ' "T;a.png" gives Texture "a.png" with Transparency
                                                ' left at 100.
                                                strArrayType = If(strArrayType.Length > 2, sPatternTexture + ";" + strArrayType(2), sPatternTexture).Split(sSeparator1, StringSplitOptions.None)
                                                If strArrayType.Length = 2 Then
                                                    cPanel.Texture = strArrayType(0).Trim
                                                    ' Val skips spaces, so an untrimmed " 40" still
                                                    ' reads as 40.
                                                    cPanel.Transparency = Val(strArrayType(1))

                                                    oStreamReader.Close()
                                                    GetPanelTextureByMaterialType = True

                                                    Exit Do
                                                ElseIf strArrayType.Length = 1 Then
                                                    cPanel.Texture = strArrayType(0).Trim

                                                    oStreamReader.Close()
                                                    GetPanelTextureByMaterialType = True

                                                    Exit Do
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' A blank line or the end of the file ends this [Types]
                                        ' section; the outer loop continues and would search a
                                        ' later [Types] section too.
                                        Exit Do
                                    End If
                                Else
                                    Exit Do
                                End If
                            Loop Until lineTXT Is Nothing
                        End If
                    End If

                Loop Until lineTXT Is Nothing

                ' Returns False here when no row matched; exceptions inside the Try are swallowed
                ' by the empty Catch.
                oStreamReader.Close()
            Catch ex As Exception
            End Try
        End If
    End Function

    ''' <summary>
    ''' The file is looked up under Curved\ with the given category. Texture and Transparency are
    ''' reset before the search.
    ''' </summary>
    Public Function GetPanelTextureByMaterialType(ByVal strMaterialCategory As String, ByVal strMaterialFile As String, ByVal cPanel As GARDENIAPannello.Curved) As Boolean
        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"

        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolderMaterial As String = strFolder + "Curved\" + strMaterialCategory
        ' The Curved overload resolves the file in Curved\, the folder that
        ' populateComboCurvedMaterials lists.
        Dim strMaterial As String = strFolderMaterial & strMaterialFile & ".dat"
        If My.Computer.FileSystem.FileExists(strMaterial) Then
            Try
                Dim oStreamReader As System.IO.StreamReader
                oStreamReader = New System.IO.StreamReader(strMaterial, System.Text.Encoding.Default)

                Dim lineTXT As String
                Dim sSeparator1() As Char
                sSeparator1 = {";"c}

                cPanel.Texture = ""
                cPanel.Transparency = 100

                'Cerca la tipologia del materiale indicato
                Do
                    lineTXT = oStreamReader.ReadLine
                    If Not lineTXT Is Nothing Then
                        'Effettua il parsing della linea appena letta
                        If lineTXT.StartsWith("[Types]") Then
                            Do
                                lineTXT = If(oStreamReader.ReadLine, "").Trim
                                If Not lineTXT Is Nothing Then
                                    If lineTXT <> "" Then
                                        Dim strArrayType() As String
                                        strArrayType = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                        If strArrayType.Length > 1 Then
                                            If cPanel.MaterialType = strArrayType(0).Trim Then
                                                Dim sPatternTexture As String
                                                sPatternTexture = strArrayType(1).Trim
                                                ' Same rebuild as in the Generic overload: with
                                                ' three or more fields, field 2 becomes the
                                                ' transparency, so "R;r.png;30" gives Texture
                                                ' "r.png" and Transparency 30.
                                                strArrayType = If(strArrayType.Length > 2, sPatternTexture + ";" + strArrayType(2), sPatternTexture).Split(sSeparator1, StringSplitOptions.None)
                                                If strArrayType.Length = 2 Then
                                                    cPanel.Texture = strArrayType(0).Trim
                                                    cPanel.Transparency = Val(strArrayType(1))

                                                    oStreamReader.Close()
                                                    GetPanelTextureByMaterialType = True

                                                    Exit Do
                                                ElseIf strArrayType.Length = 1 Then
                                                    cPanel.Texture = strArrayType(0).Trim

                                                    oStreamReader.Close()
                                                    GetPanelTextureByMaterialType = True

                                                    Exit Do
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' A blank line or the end of the file ends the section
                                        ' without a match, and the result stays False unless a
                                        ' later [Types] section matches.
                                        Exit Do
                                    End If
                                Else
                                    Exit Do
                                End If
                            Loop Until lineTXT Is Nothing
                        End If
                    End If

                Loop Until lineTXT Is Nothing

                oStreamReader.Close()
            Catch ex As Exception
            End Try
        End If
    End Function

    ''' <summary>
    ''' Reads from Covers\. The function leaves with Exit Function as soon as a row matches, and
    ''' returns True only then.
    ''' </summary>
    Public Function GetCoverTextureByMaterialType(ByVal strMaterialCategory As String, ByVal strMaterialFile As String, ByVal cCover As GARDENIAPannello.Cover) As Boolean
        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"

        Dim strFolderMaterial As String = strFolder + "Covers\" + strMaterialCategory
        ' Example: category "Glass" and file "Clear" give "<root>\Covers\Glass\Clear.dat".
        Dim strMaterial As String = strFolderMaterial & strMaterialFile & ".dat"
        If My.Computer.FileSystem.FileExists(strMaterial) Then
            Try
                Dim oStreamReader As System.IO.StreamReader
                oStreamReader = New System.IO.StreamReader(strMaterial, System.Text.Encoding.Default)

                Dim lineTXT As String
                Dim sSeparator1() As Char = {";"c}

                cCover.Texture = ""
                ' The reset happens once the file is open, so a cover with no matching row ends
                ' with an empty texture and Transparency 100.
                cCover.Transparency = 100

                'Cerca la tipologia del materiale indicato
                Do
                    lineTXT = oStreamReader.ReadLine
                    If Not lineTXT Is Nothing Then
                        'Effettua il parsing della linea appena letta
                        If lineTXT.StartsWith("[Types]") Then
                            Do
                                lineTXT = If(oStreamReader.ReadLine, "").Trim
                                If Not lineTXT Is Nothing Then
                                    If lineTXT <> "" Then
                                        Dim strArrayType() As String
                                        strArrayType = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                        If strArrayType.Length > 1 Then
                                            ' Field 0 is trimmed here, whereas
                                            ' populateCoverInformations compares it untrimmed; "C1
                                            ' ;x.png" matches "C1" in this function.
                                            If cCover.MaterialType = strArrayType(0).Trim Then
                                                Dim sPatternTexture As String
                                                sPatternTexture = strArrayType(1).Trim
                                                ' Only the trimmed field 1 is split, and it contains
                                                ' no ';', so the split gives one part: the texture
                                                ' is field 1 and Transparency keeps the 100 set
                                                ' above. Example: "C1;c.png;40" sets Texture "c.png"
                                                ' and Transparency 100.
                                                strArrayType = sPatternTexture.Split(sSeparator1, StringSplitOptions.None)
                                                If strArrayType.Length = 2 Then
                                                    cCover.Texture = strArrayType(0).Trim
                                                    cCover.Transparency = Val(strArrayType(1))

                                                    oStreamReader.Close()
                                                    GetCoverTextureByMaterialType = True

                                                    ' Exit Function leaves both loops at once, after
                                                    ' closing the reader, with the result True.
                                                    Exit Function
                                                ElseIf strArrayType.Length = 1 Then
                                                    cCover.Texture = strArrayType(0).Trim

                                                    oStreamReader.Close()
                                                    GetCoverTextureByMaterialType = True

                                                    Exit Function
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' A blank line or the end of the file closes the reader
                                        ' and returns False at once; unlike the panel overloads, a
                                        ' later [Types] section is not searched.
                                        oStreamReader.Close()
                                        Exit Function
                                    End If
                                Else
                                    oStreamReader.Close()
                                    Exit Function
                                End If
                            Loop Until lineTXT Is Nothing
                        End If
                    End If

                Loop Until lineTXT Is Nothing

                ' Reached only when the file has no [Types] header, since every way out of the
                ' section returns from the function; the result is False.
                oStreamReader.Close()
            Catch ex As Exception
            End Try
        End If
    End Function

    ''' <summary>
    ''' Reads from Borders\ with the same row rules as the cover version.
    ''' </summary>
    Public Function GetBorderTextureByMaterialType(ByVal strMaterialCategory As String, ByVal strMaterialFile As String, ByVal cBorder As GARDENIAPannello.Border) As Boolean
        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"

        Dim strFolderMaterial As String = strFolder + "Borders\" + strMaterialCategory
        ' Example: category "Stone" and file "Edge" give "<root>\Borders\Stone\Edge.dat".
        Dim strMaterial As String = strFolderMaterial & strMaterialFile & ".dat"
        If My.Computer.FileSystem.FileExists(strMaterial) Then
            Try
                Dim oStreamReader As System.IO.StreamReader
                oStreamReader = New System.IO.StreamReader(strMaterial, System.Text.Encoding.Default)

                Dim lineTXT As String
                Dim sSeparator1() As Char = {";"c}

                cBorder.Texture = ""
                ' The border reset mirrors the cover one: no match means an empty texture and
                ' Transparency 100.
                cBorder.Transparency = 100

                'Cerca la tipologia del materiale indicato
                Do
                    lineTXT = oStreamReader.ReadLine
                    If Not lineTXT Is Nothing Then
                        'Effettua il parsing della linea appena letta
                        If lineTXT.StartsWith("[Types]") Then
                            Do
                                lineTXT = If(oStreamReader.ReadLine, "").Trim
                                If Not lineTXT Is Nothing Then
                                    If lineTXT <> "" Then
                                        Dim strArrayType() As String
                                        strArrayType = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                        If strArrayType.Length > 1 Then
                                            If cBorder.MaterialType = strArrayType(0).Trim Then
                                                Dim sPatternTexture As String
                                                sPatternTexture = strArrayType(1).Trim
                                                ' As in the cover version this split yields the
                                                ' texture alone; "B1;b.png;20" sets Texture "b.png"
                                                ' and leaves Transparency at 100.
                                                strArrayType = sPatternTexture.Split(sSeparator1, StringSplitOptions.None)
                                                If strArrayType.Length = 2 Then
                                                    cBorder.Texture = strArrayType(0).Trim
                                                    cBorder.Transparency = Val(strArrayType(1))

                                                    oStreamReader.Close()
                                                    GetBorderTextureByMaterialType = True

                                                    Exit Function
                                                ElseIf strArrayType.Length = 1 Then
                                                    cBorder.Texture = strArrayType(0).Trim

                                                    oStreamReader.Close()
                                                    GetBorderTextureByMaterialType = True

                                                    Exit Function
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' A blank line or the end of the file closes the reader
                                        ' and returns False immediately.
                                        oStreamReader.Close()
                                        Exit Function
                                    End If
                                Else
                                    oStreamReader.Close()
                                    Exit Function
                                End If
                            Loop Until lineTXT Is Nothing
                        End If
                    End If

                Loop Until lineTXT Is Nothing

                ' Only a file without a [Types] header reaches this line, and the result is False.
                oStreamReader.Close()
            Catch ex As Exception
            End Try
        End If
    End Function

    ''' <summary>
    ''' Sets only cPanel.UnitPrice, from the [Price] section of the Materials file, using cPanel.S
    ''' as the thickness.
    ''' </summary>
    Public Function GetPanelPriceByThickness(ByVal strMaterialCategory As String, ByVal strMaterialFile As String, ByVal cPanel As GARDENIAPannello.Pannello) As Boolean
        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"

        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolderMaterial As String = strFolder + "Materials\" + strMaterialCategory
        ' Same Materials\ path as GetPanelTextureByMaterialType, so texture and price come from
        ' one file.
        Dim strMaterial As String = strFolderMaterial & strMaterialFile & ".dat"
        ' A missing file returns False and leaves UnitPrice unchanged. UnitPrice is never reset,
        ' so a file without [Price] also keeps the earlier price while returning True.
        If My.Computer.FileSystem.FileExists(strMaterial) Then
            Try
                Dim oStreamReader As System.IO.StreamReader
                oStreamReader = New System.IO.StreamReader(strMaterial, System.Text.Encoding.Default)

                Dim lineTXT As String
                Dim sSeparator1() As Char
                sSeparator1 = {";"c}

                'Cerca il prezzo tramite lo spessore del materiale
                Do
                    ' The outer scan reads to the end of the file, so a second [Price] section
                    ' sets the price again from its own rows.
                    lineTXT = oStreamReader.ReadLine
                    If Not lineTXT Is Nothing Then
                        'Effettua il parsing della linea appena letta
                        If lineTXT.StartsWith("[Price]") Then
                            ' If [Price] is the last line of the file, ReadLine returns Nothing
                            ' and Trim raises, so the call returns False.
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                Dim strArrayPrice() As String
                                ' The first row after the header decides the table form: one field
                                ' is a flat price, two or more fields start a table of thickness
                                ' bands.
                                strArrayPrice = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                ' A lone non-empty field is a flat price. Otherwise the first row
                                ' is a band and its price is taken unconditionally.
                                If strArrayPrice.Length < 2 And strArrayPrice(0).Trim <> "" Then
                                    ' Val reads only '.' as the decimal point and stops at the
                                    ' first other character, so "12,50" gives 12. Prices and
                                    ' thicknesses in the file must use a dot.
                                    cPanel.UnitPrice = Val(strArrayPrice(0).Trim)
                                Else
                                    ' The first band's price is taken before any thickness check,
                                    ' so it is the price for any S below the second band. Example:
                                    ' a first row 10;5 with S = 4 gives 5.
                                    cPanel.UnitPrice = Val(strArrayPrice(1).Trim)
                                    ' Rows must ascend by thickness, because the first row thicker
                                    ' than S ends the scan. Example: 3;2, 6;4 with S = 5 give 2.
                                    Do
                                        ' End of file becomes "" and ends the table like a blank
                                        ' line.
                                        lineTXT = If(oStreamReader.ReadLine, "").Trim
                                        If Not lineTXT Is Nothing Then
                                            If lineTXT = "" Then
                                                Exit Do
                                            Else
                                                strArrayPrice = lineTXT.Split(sSeparator1, StringSplitOptions.None)
                                                ' A single-field row inside the table replaces the
                                                ' band price and ends the table. Example: rows 3;2,
                                                ' 6;4, 5 with S = 10 give 4 after the second row and
                                                ' then 5.
                                                If strArrayPrice.Length < 2 And strArrayPrice(0).Trim <> "" Then
                                                    cPanel.UnitPrice = Val(strArrayPrice(0).Trim)
                                                    Exit Do
                                                Else
                                                    ' A row for exactly S applies, because the
                                                    ' comparison is <=.
                                                    If Val(strArrayPrice(0).Trim) <= cPanel.S Then
                                                        ' Val reads an empty thickness field as 0, so a row
                                                        ' whose thickness is left empty always qualifies.
                                                        cPanel.UnitPrice = Val(strArrayPrice(1).Trim)
                                                    Else
                                                        Exit Do
                                                    End If
                                                End If
                                            End If
                                        Else
                                            Exit Do
                                        End If
                                    Loop Until lineTXT Is Nothing
                                End If
                            Else
                                Exit Do
                            End If
                        End If
                    End If

                Loop Until lineTXT Is Nothing

                oStreamReader.Close()
                ' True means the file was read without an exception; it says nothing about whether
                ' a [Price] section was present.
                GetPanelPriceByThickness = True
            Catch ex As Exception
                ' On an exception the price may already hold a band value set before the failure.
                GetPanelPriceByThickness = False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Sets cCover.UnitPrice from the Covers file using cCover.Thickness. The first row is a flat
    ''' price when it has one field; otherwise bands follow the ascending rule of the panel version.
    ''' </summary>
    Public Function GetCoverPriceByThickness(ByVal strMaterialCategory As String, ByVal strMaterialFile As String, ByVal cCover As GARDENIAPannello.Cover) As Boolean
        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"

        Dim strFolderMaterial As String = strFolder + "Covers\" + strMaterialCategory
        ' Example: category "Glass" and file "Clear" give "<root>\Covers\Glass\Clear.dat",
        ' compared against cCover.Thickness below.
        Dim strMaterial As String = strFolderMaterial & strMaterialFile & ".dat"
        If My.Computer.FileSystem.FileExists(strMaterial) Then
            Try
                Dim oStreamReader As System.IO.StreamReader
                oStreamReader = New System.IO.StreamReader(strMaterial, System.Text.Encoding.Default)

                Dim lineTXT As String
                Dim sSeparator1() As Char = {";"c}

                'Cerca il prezzo tramite lo spessore del materiale
                Do
                    lineTXT = oStreamReader.ReadLine
                    If Not lineTXT Is Nothing Then
                        'Effettua il parsing della linea appena letta
                        If lineTXT.StartsWith("[Price]") Then
                            ' A [Price] header on the last line makes Trim raise on Nothing, and
                            ' the call returns False.
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                Dim strArrayPrice() As String
                                strArrayPrice = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                ' Unlike the panel version, the one-field test has no non-empty
                                ' check, so an empty line right after [Price] sets a flat price of
                                ' 0.
                                If strArrayPrice.Length < 2 Then
                                    cCover.UnitPrice = Val(strArrayPrice(0).Trim)
                                Else
                                    ' The first band's price applies whatever the thickness; later
                                    ' rows replace it while their thickness is <= Thickness.
                                    cCover.UnitPrice = Val(strArrayPrice(1).Trim)
                                    Do
                                        lineTXT = If(oStreamReader.ReadLine, "").Trim
                                        If Not lineTXT Is Nothing Then
                                            If lineTXT = "" Then
                                                Exit Do
                                            Else
                                                strArrayPrice = lineTXT.Split(sSeparator1, StringSplitOptions.None)
                                                If strArrayPrice.Length < 2 And strArrayPrice(0).Trim <> "" Then
                                                    cCover.UnitPrice = Val(strArrayPrice(0).Trim)
                                                    Exit Do
                                                Else
                                                    ' Example: rows 2;10, 4;12, 6;15 with Thickness 5
                                                    ' give 12, and the row 6;15 ends the scan.
                                                    If Val(strArrayPrice(0).Trim) <= cCover.Thickness Then
                                                        cCover.UnitPrice = Val(strArrayPrice(1).Trim)
                                                    Else
                                                        Exit Do
                                                    End If
                                                End If
                                            End If
                                        Else
                                            Exit Do
                                        End If
                                    Loop Until lineTXT Is Nothing
                                End If
                            Else
                                Exit Function
                            End If
                        End If
                    End If

                Loop Until lineTXT Is Nothing

                oStreamReader.Close()
                ' As in the panel version, True only reports that the file was read, and UnitPrice
                ' is not reset beforehand.
                GetCoverPriceByThickness = True
            Catch ex As Exception
                GetCoverPriceByThickness = False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Sets cBorder.UnitPrice from the Borders file using cBorder.Thickness, with the same table
    ''' rules as the cover version.
    ''' </summary>
    Public Function GetBorderPriceByThickness(ByVal strMaterialCategory As String, ByVal strMaterialFile As String, ByVal cBorder As GARDENIAPannello.Border) As Boolean
        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"

        Dim strFolderMaterial As String = strFolder + "Borders\" + strMaterialCategory
        ' Example: category "Stone" and file "Edge" give "<root>\Borders\Stone\Edge.dat".
        Dim strMaterial As String = strFolderMaterial & strMaterialFile & ".dat"
        If My.Computer.FileSystem.FileExists(strMaterial) Then
            Try
                Dim oStreamReader As System.IO.StreamReader
                oStreamReader = New System.IO.StreamReader(strMaterial, System.Text.Encoding.Default)

                Dim lineTXT As String
                Dim sSeparator1() As Char = {";"c}

                'Cerca il prezzo tramite lo spessore del materiale
                Do
                    lineTXT = oStreamReader.ReadLine
                    If Not lineTXT Is Nothing Then
                        'Effettua il parsing della linea appena letta
                        If lineTXT.StartsWith("[Price]") Then
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                Dim strArrayPrice() As String
                                strArrayPrice = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                ' An empty first row after [Price] gives a flat price of 0, as for
                                ' covers.
                                If strArrayPrice.Length < 2 Then
                                    cBorder.UnitPrice = Val(strArrayPrice(0).Trim)
                                Else
                                    cBorder.UnitPrice = Val(strArrayPrice(1).Trim)
                                    Do
                                        lineTXT = If(oStreamReader.ReadLine, "").Trim
                                        If Not lineTXT Is Nothing Then
                                            If lineTXT = "" Then
                                                Exit Do
                                            Else
                                                strArrayPrice = lineTXT.Split(sSeparator1, StringSplitOptions.None)
                                                If strArrayPrice.Length < 2 And strArrayPrice(0).Trim <> "" Then
                                                    cBorder.UnitPrice = Val(strArrayPrice(0).Trim)
                                                    Exit Do
                                                Else
                                                    ' Example: rows 1;3, 2;4 with Thickness 2 give 4,
                                                    ' since an equal thickness qualifies.
                                                    If Val(strArrayPrice(0).Trim) <= cBorder.Thickness Then
                                                        cBorder.UnitPrice = Val(strArrayPrice(1).Trim)
                                                    Else
                                                        Exit Do
                                                    End If
                                                End If
                                            End If
                                        Else
                                            Exit Do
                                        End If
                                    Loop Until lineTXT Is Nothing
                                End If
                            Else
                                Exit Function
                            End If
                        End If
                    End If

                Loop Until lineTXT Is Nothing

                oStreamReader.Close()
                ' True follows a complete read, whether or not a [Price] section was found.
                GetBorderPriceByThickness = True
            Catch ex As Exception
                GetBorderPriceByThickness = False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Fills cPanel from Materials\&lt;category&gt;\&lt;name&gt;.dat with the texture and
    ''' transparency for strMaterialType, the price for thickness S, density, unit of measure,
    ''' discard, the code and description expressions, the oversize rules and the grain direction.
    ''' Sections may appear in any order. Headers are matched case-sensitively at the start of the
    ''' untrimmed line, so "[OveriDims]" must be spelt exactly so.
    ''' </summary>
    Public Function populatePanelInformations(strMaterialCategory As String, strMaterialName As String, strMaterialType As String, ByRef cPanel As GARDENIAPannello.Pannello) As Boolean
        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"

        Dim strFolderMaterial As String = strFolder + "Materials\" + strMaterialCategory
        ' Example: category "Oak" and name "Board" give "<root>\Materials\Oak\Board.dat";
        ' strMaterialName is a name as listed by populateComboMaterials.
        Dim strMaterial As String = strFolderMaterial & strMaterialName & ".dat"
        ' A missing file returns False, the default of the unassigned result, and leaves cPanel
        ' untouched. True is returned only after the whole file has been read without an
        ' exception.
        If My.Computer.FileSystem.FileExists(strMaterial) Then
            ' Declared outside the Try so the Catch can close the reader when reading fails
            ' midway.
            Dim oStreamReader As System.IO.StreamReader = Nothing
            Try
                oStreamReader = New System.IO.StreamReader(strMaterial, System.Text.Encoding.Default)

                Dim lineTXT As String
                Dim sSeparator1() As Char
                sSeparator1 = {";"c}
                ' S1tmp is shared by the [Types] and [OveriDims] parsers; each use overwrites it
                ' before reading it.
                Dim S1tmp() As String

                ' The whole file is read in one pass. Each header check below sees the line left
                ' by the checks above it, so a line that ends one section is tested only against
                ' the headers that follow in this chain. A header whose check sits earlier in the
                ' chain is passed over by the next ReadLine.
                Do
                    ' The header tests below run on this same lineTXT in a fixed order: Types,
                    ' Price, DM, UM, Discard, AutoCode, OveriDims, GrainDirection.
                    lineTXT = oStreamReader.ReadLine
                    If Not lineTXT Is Nothing Then
                        'Effettua il parsing della linea appena letta
                        If lineTXT.StartsWith("[Types]") Then
                            ' Texture and Transparency are reset only when a [Types] header is
                            ' present; a file without one leaves the values cPanel already held.
                            cPanel.Texture = ""
                            cPanel.Transparency = 100

                            'Cerca la tipologia del materiale indicato
                            Do
                                ' End of file comes back as "" through the If operator, so it ends
                                ' the search like a blank line.
                                lineTXT = If(oStreamReader.ReadLine, "").Trim
                                If Not lineTXT Is Nothing Then
                                    ' When no row matches, only a blank line stops this loop. A
                                    ' '[' or '#' line is split and compared like a type row, so
                                    ' without a blank line the following sections are consumed as
                                    ' type rows and lost. When a row does match, the loop ends
                                    ' there and the remaining type rows fall to the outer loop,
                                    ' which ignores them.
                                    If lineTXT = "" Then
                                        Exit Do
                                    Else
                                        S1tmp = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                        If S1tmp.Length > 1 Then
                                            Dim plT As Integer
                                            ' Starts at 100 for every row; only a matching
                                            ' three-field row changes it.
                                            plT = 100
                                            ' Field 0 is trimmed before it is compared with
                                            ' strMaterialType, so spaces around the type name in
                                            ' the file do not matter; cPanel.MaterialType is not
                                            ' read by this overload.
                                            If strMaterialType = S1tmp(0).Trim Then
                                                Dim sPatternTexture As String
                                                sPatternTexture = S1tmp(1).Trim
                                                ' Transparency is read only from a row with exactly
                                                ' three fields; two fields, or four and more, leave
                                                ' it at 100. Example: "T1;t1.png;60" gives Texture
                                                ' "t1.png" and Transparency 60.
                                                If S1tmp.Length = 3 Then
                                                    plT = Val(S1tmp(2))
                                                End If
                                                ' Field 1 came from a ';' split, so this split
                                                ' returns it whole, and Texture is field 1 trimmed.
                                                S1tmp = sPatternTexture.Split(sSeparator1, StringSplitOptions.None)

                                                cPanel.Texture = S1tmp(0).Trim
                                                cPanel.Transparency = plT

                                                ' After a match lineTXT still holds the type row,
                                                ' which the header tests below then check; a row
                                                ' that does not begin with a header text matches
                                                ' none of them.
                                                Exit Do
                                            End If
                                        End If
                                    End If
                                Else
                                    Exit Do
                                End If
                            Loop Until lineTXT Is Nothing

                        End If

                        'Cerca il prezzo tramite lo spessore del materiale
                        If lineTXT.StartsWith("[Price]") Then
                            ' If [Price] is the last line, Trim raises on the Nothing that
                            ' ReadLine returns; the Catch closes the reader and the call returns
                            ' False, keeping what was set before.
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                Dim strArrayPrice() As String
                                strArrayPrice = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                ' A single field on the first row is a flat price for every
                                ' thickness, and an empty first row gives a flat price of 0. With
                                ' two or more fields the first row is a band whose price is taken
                                ' whatever the thickness, so it also applies to panels thinner
                                ' than that band.
                                If strArrayPrice.Length < 2 Then
                                    cPanel.UnitPrice = Val(strArrayPrice(0).Trim)
                                Else
                                    cPanel.UnitPrice = Val(strArrayPrice(1).Trim)
                                    ' Rows must be in ascending thickness. Each row whose
                                    ' thickness is <= S replaces the price, and the first thicker
                                    ' row stops the scan. Example: rows 10;5, 18;7, 25;9 with S =
                                    ' 20 give 7; with S = 8 they give 5, taken from the first row.
                                    Do
                                        ' This loop reads without the If fallback, so the end of
                                        ' the file leaves lineTXT as Nothing, which the check
                                        ' after the [Price] block relies on.
                                        lineTXT = oStreamReader.ReadLine
                                        If Not lineTXT Is Nothing Then
                                            If lineTXT = "" Then
                                                Exit Do
                                            Else
                                                strArrayPrice = lineTXT.Trim.Split(sSeparator1, StringSplitOptions.None)
                                                ' A single-field row ends the table and its value
                                                ' becomes the price. A header written right after
                                                ' the rows without a blank line is read as such a
                                                ' row, Val gives 0 for it, and 0 becomes the price.
                                                If strArrayPrice.Length < 2 And strArrayPrice(0) <> "" Then
                                                    cPanel.UnitPrice = Val(strArrayPrice(0).Trim)
                                                    Exit Do
                                                Else
                                                    If Val(strArrayPrice(0).Trim) <= cPanel.S Then
                                                        cPanel.UnitPrice = Val(strArrayPrice(1).Trim)
                                                    Else
                                                        Exit Do
                                                    End If
                                                End If
                                            End If
                                        Else
                                            Exit Do
                                        End If
                                    Loop Until lineTXT Is Nothing
                                End If
                            End If
                        End If

                        ' lineTXT is Nothing here only when the price table reached the end of the
                        ' file; leaving now keeps the StartsWith calls below from running on
                        ' Nothing.
                        If lineTXT Is Nothing Then Exit Do

                        'Estrae la Densità
                        If lineTXT.StartsWith("[DM]") Then
                            ' Density, unit of measure, discard and grain direction each take the
                            ' single line after their header through Val, so a non-numeric line
                            ' gives 0.
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                ' Val stops at a comma, so "0,75" gives 0; decimals in this line
                                ' must use a dot.
                                cPanel.Density = Val(lineTXT)
                            End If
                        End If

                        'Estrae l'unità di misura
                        If lineTXT.StartsWith("[UM]") Then
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                ' UnitOfMeasure is stored as the number Val reads, so the line
                                ' must hold a numeric code.
                                cPanel.UnitOfMeasure = Val(lineTXT)
                            End If
                        End If

                        'Cerca lo sfrido per i calcoli avanzati
                        If lineTXT.StartsWith("[Discard]") Then
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                ' Discard is numeric too; "5%" reads as 5 because Val stops at the
                                ' first non-numeric character.
                                cPanel.Discard = Val(lineTXT)
                            End If
                        End If

                        'Legge le espressioni automatiche per generare codice e descrizione
                        If lineTXT.StartsWith("[AutoCode]") Then
                            ' The two lines after [AutoCode] are fixed by position: the first is
                            ' the code expression and the second the description expression. Both
                            ' are stored as trimmed text.
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                ' The expression lines are stored as text and not evaluated here.
                                cPanel.CodeExpression = lineTXT
                            End If
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                cPanel.DescrExpression = lineTXT
                            End If
                        End If

                        'Cerca le modifiche dimensionali
                        If lineTXT.StartsWith("[OveriDims]") Then
                            ' Up to three rows of the form "option;value" fill H, L and S in that
                            ' order; the option goes through Val and the value stays text. A
                            ' blank, '#' or '[' line before the third row ends the block and
                            ' leaves the remaining axes unchanged. Example: rows 1;10 and 0;5 set
                            ' H to 1 and "10", L to 0 and "5", and leave S alone.
                            Dim iStep As Integer = 1

                            Do
                                ' bExit starts True on each pass and only a stored H or L row
                                ' clears it, which is how any other line ends the block.
                                Dim bExit As Boolean = True
                                ' Read untrimmed, so the '#' and '[' tests see any leading spaces.
                                lineTXT = oStreamReader.ReadLine
                                If Not lineTXT Is Nothing Then
                                    ' This test is on the untrimmed line, so an indented '#' or
                                    ' '[' counts as a data row.
                                    If Not lineTXT.StartsWith("#") And Not lineTXT.StartsWith("[") Then
                                        If lineTXT.Trim <> "" Then
                                            ' Each row needs a ';'. Without it field 1 does not
                                            ' exist, the read raises, and the whole call reports
                                            ' False.
                                            S1tmp = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                            ' iStep counts stored data rows, not lines read; it
                                            ' advances only after a row has been stored.
                                            Select Case iStep
                                                Case 1
                                                    ' The option is the number Val reads and the value
                                                    ' stays trimmed text, so a value such as "L/10" is
                                                    ' kept as written.
                                                    cPanel.OverdimOptionH = Val(S1tmp(0))
                                                    cPanel.OverdimValueH = S1tmp(1).Trim
                                                    bExit = False
                                                Case 2
                                                    cPanel.OverdimOptionL = Val(S1tmp(0))
                                                    cPanel.OverdimValueL = S1tmp(1).Trim
                                                    bExit = False
                                                Case Else
                                                    cPanel.OverdimOptionS = Val(S1tmp(0))
                                                    cPanel.OverdimValueS = S1tmp(1).Trim
                                                    bExit = True
                                            End Select
                                            iStep += 1
                                        End If
                                    End If
                                End If
                                ' When the block ends on a header line, that header is still in
                                ' lineTXT and only the [GrainDirection] test below sees it; after
                                ' the third row lineTXT holds that row instead.
                                If bExit = True Then Exit Do
                            Loop Until lineTXT Is Nothing
                        End If

                        'Estrae l'opzione di inserimento
                        If lineTXT IsNot Nothing AndAlso lineTXT.StartsWith("[GrainDirection]") Then
                            ' The guard in the If above is needed because the [OveriDims] loop may
                            ' leave lineTXT as Nothing at end of file. The value line is read
                            ' untrimmed and trimmed only for Val.
                            lineTXT = oStreamReader.ReadLine
                            If Not lineTXT Is Nothing Then
                                ' A non-numeric line stores 0, since Val returns 0 for it.
                                cPanel.GrainDirection = Val(lineTXT.Trim)
                            End If
                        End If
                    End If

                Loop Until lineTXT Is Nothing

                oStreamReader.Close()
                ' True only after the outer loop reached the end of the file; sections missing
                ' from the file leave the matching fields of cPanel untouched.
                populatePanelInformations = True
            Catch ex As Exception
                populatePanelInformations = False
                ' Fields assigned before the exception stay on cPanel, so a False result can come
                ' with a partly filled panel.
                If oStreamReader IsNot Nothing Then oStreamReader.Close()
            End Try
        End If
    End Function

    ''' <summary>
    ''' Same reading as the Pannello overload, but the type is matched against cPanel.MaterialType,
    ''' and Transparency is reset to 100 when [Types] is reached.
    ''' </summary>
    Public Function populatePanelInformations(strMaterialCategory As String, strMaterialFile As String, strMaterialType As String, ByRef cPanel As GARDENIAPannello.Generic) As Boolean
        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"

        Dim strFolderMaterial As String = strFolder + "Materials\" + strMaterialCategory
        ' Example: category "Oak" and file "Board" give "<root>\Materials\Oak\Board.dat", the same
        ' file the Pannello overload reads.
        Dim strMaterial As String = strFolderMaterial & strMaterialFile & ".dat"
        If My.Computer.FileSystem.FileExists(strMaterial) Then
            Dim oStreamReader As System.IO.StreamReader = Nothing
            Try
                oStreamReader = New System.IO.StreamReader(strMaterial, System.Text.Encoding.Default)

                Dim lineTXT As String
                Dim sSeparator1() As Char
                sSeparator1 = {";"c}
                Dim S1tmp() As String

                Do
                    lineTXT = oStreamReader.ReadLine
                    If Not lineTXT Is Nothing Then
                        'Effettua il parsing della linea appena letta
                        If lineTXT.StartsWith("[Types]") Then
                            ' As in the Pannello overload, the reset happens only when a [Types]
                            ' header exists.
                            cPanel.Texture = ""
                            cPanel.Transparency = 100

                            'Cerca la tipologia del materiale indicato
                            Do
                                lineTXT = If(oStreamReader.ReadLine, "").Trim
                                If Not lineTXT Is Nothing Then
                                    ' Only a blank line ends the type search when no row matches,
                                    ' so the section after [Types] must be preceded by a blank
                                    ' line.
                                    If lineTXT = "" Then
                                        Exit Do
                                    Else
                                        S1tmp = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                        If S1tmp.Length > 1 Then
                                            If cPanel.MaterialType = S1tmp(0).Trim Then
                                                Dim sPatternTexture As String
                                                sPatternTexture = S1tmp(1).Trim
                                                ' Joining "texture;field 2" and splitting again
                                                ' gives two parts when the row has three or more
                                                ' fields, so transparency comes from field 2 even on
                                                ' rows with four or more fields, unlike the Pannello
                                                ' overload. Example: "T;t.png;70;x" gives Texture
                                                ' "t.png" and Transparency 70.
                                                S1tmp = If(S1tmp.Length > 2, sPatternTexture + ";" + S1tmp(2), sPatternTexture).Split(sSeparator1, StringSplitOptions.None)

                                                If S1tmp.Length = 2 Then
                                                    cPanel.Texture = S1tmp(0).Trim
                                                    ' Val skips leading spaces, so the untrimmed part
                                                    ' still reads as a number.
                                                    cPanel.Transparency = Val(S1tmp(1))

                                                    Exit Do
                                                ElseIf S1tmp.Length = 1 Then
                                                    cPanel.Texture = S1tmp(0).Trim

                                                    Exit Do
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    Exit Do
                                End If
                            Loop Until lineTXT Is Nothing

                        End If

                        'Cerca il prezzo tramite lo spessore del materiale
                        If lineTXT.StartsWith("[Price]") Then
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                Dim strArrayPrice() As String
                                strArrayPrice = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                If strArrayPrice.Length < 2 Then
                                    cPanel.UnitPrice = Val(strArrayPrice(0).Trim)
                                Else
                                    cPanel.UnitPrice = Val(strArrayPrice(1).Trim)
                                    Do
                                        ' This price loop keeps the If fallback, so end of file
                                        ' gives "" and lineTXT is never Nothing after it; the
                                        ' header tests below therefore run without a Nothing
                                        ' check.
                                        lineTXT = If(oStreamReader.ReadLine, "").Trim
                                        If Not lineTXT Is Nothing Then
                                            If lineTXT = "" Then
                                                Exit Do
                                            Else
                                                strArrayPrice = lineTXT.Split(sSeparator1, StringSplitOptions.None)
                                                ' Rows ascend by thickness, and the first row
                                                ' thicker than S stops the scan. Example: 10;5 then
                                                ' 18;7 with S = 18 gives 7, because equal thickness
                                                ' counts.
                                                If strArrayPrice.Length < 2 And strArrayPrice(0).Trim <> "" Then
                                                    cPanel.UnitPrice = Val(strArrayPrice(0).Trim)
                                                    Exit Do
                                                Else
                                                    If Val(strArrayPrice(0).Trim) <= cPanel.S Then
                                                        cPanel.UnitPrice = Val(strArrayPrice(1).Trim)
                                                    Else
                                                        Exit Do
                                                    End If
                                                End If
                                            End If
                                        Else
                                            Exit Do
                                        End If
                                    Loop Until lineTXT Is Nothing
                                End If
                            End If
                        End If

                        'Estrae la Densità
                        If lineTXT.StartsWith("[DM]") Then
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                ' Same Val rule as the Pannello overload: decimals in the file
                                ' must use a dot.
                                cPanel.Density = Val(lineTXT)
                            End If
                        End If

                        'Estrae l'unità di misura
                        If lineTXT.StartsWith("[UM]") Then
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                cPanel.UnitOfMeasure = Val(lineTXT)
                            End If
                        End If

                        'Cerca lo sfrido per i calcoli avanzati
                        If lineTXT.StartsWith("[Discard]") Then
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                cPanel.Discard = Val(lineTXT)
                            End If
                        End If

                        'Legge le espressioni automatiche per generare codice e descrizione
                        If lineTXT.StartsWith("[AutoCode]") Then
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                cPanel.CodeExpression = lineTXT
                            End If
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                cPanel.DescrExpression = lineTXT
                            End If
                        End If

                        'Cerca le modifiche dimensionali
                        If lineTXT.StartsWith("[OveriDims]") Then
                            ' Oversize rows are read exactly as in the Pannello overload: up to
                            ' three "option;value" rows for H, L and S.
                            Dim iStep As Integer = 1

                            Do
                                Dim bExit As Boolean = True
                                lineTXT = oStreamReader.ReadLine
                                If Not lineTXT Is Nothing Then
                                    If Not lineTXT.StartsWith("#") And Not lineTXT.StartsWith("[") Then
                                        If lineTXT.Trim <> "" Then
                                            ' Each oversize row needs "option;value". A row
                                            ' without ';' raises on field 1 and the call returns
                                            ' False.
                                            S1tmp = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                            Select Case iStep
                                                Case 1
                                                    cPanel.OverdimOptionH = Val(S1tmp(0))
                                                    cPanel.OverdimValueH = S1tmp(1).Trim
                                                    bExit = False
                                                Case 2
                                                    cPanel.OverdimOptionL = Val(S1tmp(0))
                                                    cPanel.OverdimValueL = S1tmp(1).Trim
                                                    bExit = False
                                                Case Else
                                                    cPanel.OverdimOptionS = Val(S1tmp(0))
                                                    cPanel.OverdimValueS = S1tmp(1).Trim
                                                    bExit = True
                                            End Select
                                            iStep += 1
                                        End If
                                    End If
                                End If
                                ' Ends the block after the third row or on the first line that is
                                ' not a data row; that line stays in lineTXT for the
                                ' [GrainDirection] test.
                                If bExit = True Then Exit Do
                            Loop Until lineTXT Is Nothing
                        End If

                        'Estrae l'opzione di inserimento
                        If lineTXT IsNot Nothing AndAlso lineTXT.StartsWith("[GrainDirection]") Then
                            lineTXT = oStreamReader.ReadLine
                            If Not lineTXT Is Nothing Then
                                cPanel.GrainDirection = Val(lineTXT.Trim)
                            End If
                        End If
                    End If

                Loop Until lineTXT Is Nothing

                oStreamReader.Close()
                ' Reaching the end of the file gives True; sections absent from the file leave the
                ' matching cPanel fields as they were.
                populatePanelInformations = True
            Catch ex As Exception
                populatePanelInformations = False
                ' Values set before the failure are kept on cPanel.
                If oStreamReader IsNot Nothing Then oStreamReader.Close()
            End Try
        End If
    End Function

    Public Function populatePanelInformations(strMaterialCategory As String, strMaterialFile As String, strMaterialType As String, ByRef cPanel As GARDENIAPannello.Curved) As Boolean
        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"

        ' The path uses Curved\, the folder listed by populateComboCurvedMaterials and read by
        ' populateComboCurvedTypes and populateComboCurvedS.
        Dim strFolderMaterial As String = strFolder + "Curved\" + strMaterialCategory
        Dim strMaterial As String = strFolderMaterial & strMaterialFile & ".dat"
        If My.Computer.FileSystem.FileExists(strMaterial) Then
            Dim oStreamReader As System.IO.StreamReader = Nothing
            Try
                oStreamReader = New System.IO.StreamReader(strMaterial, System.Text.Encoding.Default)

                Dim lineTXT As String
                Dim sSeparator1() As Char
                sSeparator1 = {";"c}
                Dim S1tmp() As String

                Do
                    lineTXT = oStreamReader.ReadLine
                    If Not lineTXT Is Nothing Then
                        'Effettua il parsing della linea appena letta
                        If lineTXT.StartsWith("[Types]") Then
                            cPanel.Texture = ""
                            cPanel.Transparency = 100

                            'Cerca la tipologia del materiale indicato
                            Do
                                lineTXT = If(oStreamReader.ReadLine, "").Trim
                                If Not lineTXT Is Nothing Then
                                    If lineTXT = "" Then
                                        Exit Do
                                    Else
                                        S1tmp = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                        If S1tmp.Length > 1 Then
                                            If cPanel.MaterialType = S1tmp(0).Trim Then
                                                Dim sPatternTexture As String
                                                sPatternTexture = S1tmp(1).Trim
                                                ' With three or more fields, field 2 becomes the
                                                ' transparency; "C;c.png;55" gives Texture "c.png"
                                                ' and Transparency 55.
                                                S1tmp = If(S1tmp.Length > 2, sPatternTexture + ";" + S1tmp(2), sPatternTexture).Split(sSeparator1, StringSplitOptions.None)

                                                If S1tmp.Length = 2 Then
                                                    cPanel.Texture = S1tmp(0).Trim
                                                    cPanel.Transparency = Val(S1tmp(1))

                                                    Exit Do
                                                ElseIf S1tmp.Length = 1 Then
                                                    cPanel.Texture = S1tmp(0).Trim

                                                    Exit Do
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    Exit Do
                                End If
                            Loop Until lineTXT Is Nothing

                        End If

                        'Cerca il prezzo tramite lo spessore del materiale
                        If lineTXT.StartsWith("[Price]") Then
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                Dim strArrayPrice() As String
                                strArrayPrice = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                If strArrayPrice.Length < 2 Then
                                    cPanel.UnitPrice = Val(strArrayPrice(0).Trim)
                                Else
                                    cPanel.UnitPrice = Val(strArrayPrice(1).Trim)
                                    Do
                                        ' End of file becomes "" and ends the table like a blank
                                        ' line.
                                        lineTXT = If(oStreamReader.ReadLine, "").Trim
                                        If Not lineTXT Is Nothing Then
                                            If lineTXT = "" Then
                                                Exit Do
                                            Else
                                                strArrayPrice = lineTXT.Split(sSeparator1, StringSplitOptions.None)
                                                ' Same ascending-thickness rule as the panel
                                                ' overloads. A single-field row sets a flat price
                                                ' and ends the table.
                                                If strArrayPrice.Length < 2 And strArrayPrice(0).Trim <> "" Then
                                                    cPanel.UnitPrice = Val(strArrayPrice(0).Trim)
                                                    Exit Do
                                                Else
                                                    If Val(strArrayPrice(0).Trim) <= cPanel.S Then
                                                        cPanel.UnitPrice = Val(strArrayPrice(1).Trim)
                                                    Else
                                                        Exit Do
                                                    End If
                                                End If
                                            End If
                                        Else
                                            Exit Do
                                        End If
                                    Loop Until lineTXT Is Nothing
                                End If
                            End If
                        End If

                        'Estrae la Densità
                        If lineTXT.StartsWith("[DM]") Then
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                cPanel.Density = Val(lineTXT)
                            End If
                        End If

                        'Estrae l'unità di misura
                        If lineTXT.StartsWith("[UM]") Then
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                cPanel.UnitOfMeasure = Val(lineTXT)
                            End If
                        End If

                        'Cerca lo sfrido per i calcoli avanzati
                        If lineTXT.StartsWith("[Discard]") Then
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                cPanel.Discard = Val(lineTXT)
                            End If
                        End If

                        'Legge le espressioni automatiche per generare codice e descrizione
                        If lineTXT.StartsWith("[AutoCode]") Then
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                ' Stored as text, one line each, in the same fixed order as the
                                ' other overloads: code expression first, then description.
                                cPanel.CodeExpression = lineTXT
                            End If
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                cPanel.DescrExpression = lineTXT
                            End If
                        End If

                        'Cerca le modifiche dimensionali
                        If lineTXT.StartsWith("[OveriDims]") Then
                            Dim iStep As Integer = 1

                            Do
                                Dim bExit As Boolean = True
                                lineTXT = oStreamReader.ReadLine
                                If Not lineTXT Is Nothing Then
                                    If Not lineTXT.StartsWith("#") And Not lineTXT.StartsWith("[") Then
                                        If lineTXT.Trim <> "" Then
                                            ' H, L and then S, one row each. A fourth row is never
                                            ' read because the third one ends the block.
                                            S1tmp = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                            Select Case iStep
                                                Case 1
                                                    cPanel.OverdimOptionH = Val(S1tmp(0))
                                                    cPanel.OverdimValueH = S1tmp(1).Trim
                                                    bExit = False
                                                Case 2
                                                    cPanel.OverdimOptionL = Val(S1tmp(0))
                                                    cPanel.OverdimValueL = S1tmp(1).Trim
                                                    bExit = False
                                                Case Else
                                                    cPanel.OverdimOptionS = Val(S1tmp(0))
                                                    cPanel.OverdimValueS = S1tmp(1).Trim
                                                    bExit = True
                                            End Select
                                            iStep += 1
                                        End If
                                    End If
                                End If
                                If bExit = True Then Exit Do
                            Loop Until lineTXT Is Nothing
                        End If

                        'Estrae l'opzione di inserimento
                        If lineTXT IsNot Nothing AndAlso lineTXT.StartsWith("[GrainDirection]") Then
                            lineTXT = oStreamReader.ReadLine
                            If Not lineTXT Is Nothing Then
                                cPanel.GrainDirection = Val(lineTXT.Trim)
                            End If
                        End If
                    End If

                Loop Until lineTXT Is Nothing

                oStreamReader.Close()
                ' True after the whole file is read, whichever sections it contained.
                populatePanelInformations = True
            Catch ex As Exception
                populatePanelInformations = False
                ' Partial values set before the failure remain on cPanel.
                If oStreamReader IsNot Nothing Then oStreamReader.Close()
            End Try
        End If
    End Function

    Public Function populateCoverInformations(strMaterialCategory As String, strMaterialFile As String, cCover As GARDENIAPannello.Cover) As Boolean
        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"

        Dim strFolderMaterial As String = strFolder + "Covers\" + strMaterialCategory
        ' Example: category "Glass" and file "Clear" give "<root>\Covers\Glass\Clear.dat".
        Dim strMaterial As String = strFolderMaterial & strMaterialFile & ".dat"
        If My.Computer.FileSystem.FileExists(strMaterial) Then
            ' Declared before the Try so the Catch can close it.
            Dim oStreamReader As System.IO.StreamReader = Nothing
            Try
                oStreamReader = New System.IO.StreamReader(strMaterial, System.Text.Encoding.Default)

                Dim lineTXT As String
                Dim sSeparator1() As Char = {";"c}
                Dim S1tmp() As String

                Do
                    lineTXT = oStreamReader.ReadLine
                    If Not lineTXT Is Nothing Then
                        'Effettua il parsing della linea appena letta
                        If lineTXT.StartsWith("[Types]") Then
                            'Cerca la tipologia del materiale indicato
                            Do
                                ' The loop runs until a blank line or the end of the file, which
                                ' becomes "" here, so a header written directly under the type
                                ' rows is read as a type row and its section is not seen.
                                lineTXT = If(oStreamReader.ReadLine, "").Trim
                                If Not lineTXT Is Nothing Then
                                    If lineTXT = "" Then
                                        Exit Do
                                    Else
                                        S1tmp = lineTXT.Split(sSeparator1, StringSplitOptions.None)
                                        ' Field 0 is compared untrimmed, so a space before the ';'
                                        ' prevents a match. When no row matches, Texture and
                                        ' Transparency keep whatever cCover held before, because
                                        ' they are not reset here.
                                        If S1tmp(0) = cCover.MaterialType Then
                                            ' Covers always get Transparency 100. Fields after the
                                            ' texture are ignored, and a row holding only the type
                                            ' name clears the texture.
                                            If S1tmp.Length > 2 Then
                                                cCover.Texture = S1tmp(1).Trim
                                                cCover.Transparency = 100
                                            ElseIf S1tmp.Length = 2 Then
                                                cCover.Texture = S1tmp(1).Trim
                                                cCover.Transparency = 100
                                            ElseIf S1tmp.Length = 1 Then
                                                cCover.Texture = ""
                                                cCover.Transparency = 100
                                            End If
                                            ' A match ends the search; the rest of the section
                                            ' falls to the outer loop, which ignores rows that do
                                            ' not begin with a header text.
                                            Exit Do
                                        End If
                                    End If
                                End If

                            Loop Until lineTXT = ""

                        End If

                        'Cerca il prezzo tramite lo spessore del materiale
                        If lineTXT.StartsWith("[Price]") Then
                            ' Unlike the panel table, there is no early stop and no flat-price
                            ' row. Each two-field row whose thickness is <= Thickness overwrites
                            ' the price, so the last such row in file order wins. Example: 0;3,
                            ' 1;4, 2;5 with Thickness 1.5 give 4; written as 1;4, 0;3 they give 3.
                            ' If no row qualifies, UnitPrice keeps its earlier value.
                            Do
                                ' Reading starts on the line right after [Price], and every row,
                                ' the first included, is tested in the same way.
                                lineTXT = If(oStreamReader.ReadLine, "").Trim
                                If Not lineTXT Is Nothing Then
                                    If lineTXT = "" Then
                                        ' The blank line that ends the table is consumed here and
                                        ' lineTXT becomes "", so the header tests below see
                                        ' nothing and the next header is found by the next outer
                                        ' ReadLine.
                                        Exit Do
                                    Else
                                        S1tmp = lineTXT.Split(sSeparator1, StringSplitOptions.None)
                                        ' Rows with one field or with three and more are skipped,
                                        ' so there is no flat price in this table.
                                        If S1tmp.Length = 2 Then
                                            If Val(S1tmp(0).Trim) <= cCover.Thickness Then
                                                cCover.UnitPrice = Val(S1tmp(1).Trim)
                                            End If
                                        End If
                                    End If
                                End If
                            Loop Until lineTXT = ""
                        End If

                        'Estrae l'unità di misura
                        If lineTXT.StartsWith("[UM]") Then
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                ' UnitOfMeasure is the number Val reads from the trimmed line.
                                cCover.UnitOfMeasure = Val(lineTXT)
                            End If
                        End If

                        'Cerca lo sfrido per i calcoli avanzati
                        If lineTXT.StartsWith("[Discard]") Then
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                ' Val stops at a comma, so "3,5" gives 3; decimals must use a dot.
                                cCover.Discard = Val(lineTXT)
                            End If
                        End If

                        'Cerca le modifiche dimensionali
                        If lineTXT.StartsWith("[OveriDims]") Then
                            ' Same three-row oversize layout as the panels: H, L, then S, each
                            ' written as "option;value".
                            Dim iStep As Integer = 1

                            Do
                                Dim bExit As Boolean = True
                                lineTXT = oStreamReader.ReadLine
                                If Not lineTXT Is Nothing Then
                                    If Not lineTXT.StartsWith("#") And Not lineTXT.StartsWith("[") Then
                                        If lineTXT.Trim <> "" Then
                                            S1tmp = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                            Select Case iStep
                                                Case 1
                                                    cCover.OverdimOptionH = Val(S1tmp(0))
                                                    cCover.OverdimValueH = S1tmp(1).Trim
                                                    bExit = False
                                                Case 2
                                                    cCover.OverdimOptionL = Val(S1tmp(0))
                                                    cCover.OverdimValueL = S1tmp(1).Trim
                                                    bExit = False
                                                ' Covers stop after the third row, exactly as the
                                                ' panel overloads do.
                                                Case 3
                                                    cCover.OverdimOptionS = Val(S1tmp(0))
                                                    cCover.OverdimValueS = S1tmp(1).Trim
                                                    bExit = True
                                            End Select

                                            ' iStep passes 3 only after the third row, whose
                                            ' branch already ends the block, so Case 3 is the last
                                            ' one used.
                                            iStep += 1
                                        End If
                                    End If
                                End If
                                If bExit = True Then Exit Do
                            Loop Until lineTXT Is Nothing

                        End If
                    End If

                Loop Until lineTXT Is Nothing

                oStreamReader.Close()
                ' OveriDims is the last section test, so a line that ends the oversize block is
                ' not checked again, and lineTXT being Nothing there simply ends the outer loop.
                ' True follows a read to the end of the file.
                populateCoverInformations = True
            Catch ex As Exception
                populateCoverInformations = False
                ' Fields set before the failure stay on cCover.
                If oStreamReader IsNot Nothing Then oStreamReader.Close()
            End Try
        End If
    End Function

    Public Function populateBorderInformations(strMaterialCategory As String, strMaterialFile As String, cBorder As GARDENIAPannello.Border) As Boolean
        If strMaterialCategory <> "" Then
            strMaterialCategory = strMaterialCategory + "\"
        End If

        Dim strFolder As String = GetPanelFolder()
        If Not strFolder.EndsWith("\") Then strFolder += "\"

        Dim strFolderMaterial As String = strFolder + "Borders\" + strMaterialCategory
        ' Example: category "Stone" and file "Edge" give "<root>\Borders\Stone\Edge.dat".
        Dim strMaterial As String = strFolderMaterial & strMaterialFile & ".dat"
        If My.Computer.FileSystem.FileExists(strMaterial) Then
            Dim oStreamReader As System.IO.StreamReader = Nothing
            Try
                oStreamReader = New System.IO.StreamReader(strMaterial, System.Text.Encoding.Default)

                Dim lineTXT As String
                Dim sSeparator1() As Char = {";"c}
                Dim S1tmp() As String

                Do
                    lineTXT = oStreamReader.ReadLine
                    If Not lineTXT Is Nothing Then
                        'Effettua il parsing della linea appena letta
                        If lineTXT.StartsWith("[Types]") Then
                            'Cerca la tipologia del materiale indicato
                            Do
                                ' End of file becomes "" and ends the search; as for covers, a
                                ' header directly under the type rows is consumed as a type row.
                                lineTXT = If(oStreamReader.ReadLine, "").Trim
                                If Not lineTXT Is Nothing Then
                                    If lineTXT = "" Then
                                        Exit Do
                                    Else
                                        S1tmp = lineTXT.Split(sSeparator1, StringSplitOptions.None)
                                        ' Untrimmed comparison, as for covers. With no match, the
                                        ' earlier Texture and Transparency remain.
                                        If S1tmp(0) = cBorder.MaterialType Then
                                            If S1tmp.Length > 2 Then
                                                cBorder.Texture = S1tmp(1).Trim
                                                cBorder.Transparency = 100
                                            ElseIf S1tmp.Length = 2 Then
                                                cBorder.Texture = S1tmp(1).Trim
                                                cBorder.Transparency = 100
                                            ElseIf S1tmp.Length = 1 Then
                                                cBorder.Texture = ""
                                                cBorder.Transparency = 100
                                            End If
                                            ' A match ends the search; without one, the blank line
                                            ' ends it and Texture stays as it was.
                                            Exit Do
                                        End If
                                    End If
                                End If

                            Loop Until lineTXT = ""

                        End If

                        'Cerca il prezzo tramite lo spessore del materiale
                        If lineTXT.StartsWith("[Price]") Then
                            ' The last two-field row whose thickness is <= Thickness wins, and no
                            ' early stop is made. Example: 0;2, 1;3 with Thickness 0.5 give 2.
                            Do
                                ' Rows are read from the line right after [Price]; a blank line or
                                ' the end of the file ends the table.
                                lineTXT = If(oStreamReader.ReadLine, "").Trim
                                If Not lineTXT Is Nothing Then
                                    If lineTXT = "" Then
                                        Exit Do
                                    Else
                                        S1tmp = lineTXT.Split(sSeparator1, StringSplitOptions.None)
                                        If S1tmp.Length = 2 Then
                                            If Val(S1tmp(0).Trim) <= cBorder.Thickness Then
                                                cBorder.UnitPrice = Val(S1tmp(1).Trim)
                                            End If
                                        End If
                                    End If
                                End If
                            Loop Until lineTXT = ""
                        End If

                        'Estrae l'unità di misura
                        If lineTXT.StartsWith("[UM]") Then
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                ' UnitOfMeasure is the number Val reads from the trimmed line.
                                cBorder.UnitOfMeasure = Val(lineTXT)
                            End If
                        End If

                        'Cerca lo sfrido per i calcoli avanzati
                        If lineTXT.StartsWith("[Discard]") Then
                            lineTXT = oStreamReader.ReadLine.Trim
                            If Not lineTXT Is Nothing Then
                                ' Discard is read the same way; "2,5" gives 2 because Val stops at
                                ' the comma.
                                cBorder.Discard = Val(lineTXT)
                            End If
                        End If

                        'Cerca le modifiche dimensionali
                        If lineTXT.StartsWith("[OveriDims]") Then
                            ' Oversize rows follow the cover layout; a fourth data row is left to
                            ' the outer loop, which ignores it.
                            Dim iStep As Integer = 1

                            Do
                                Dim bExit As Boolean = True
                                lineTXT = oStreamReader.ReadLine
                                If Not lineTXT Is Nothing Then
                                    If Not lineTXT.StartsWith("#") And Not lineTXT.StartsWith("[") Then
                                        If lineTXT.Trim <> "" Then
                                            S1tmp = lineTXT.Split(sSeparator1, StringSplitOptions.None)

                                            Select Case iStep
                                                Case 1
                                                    cBorder.OverdimOptionH = Val(S1tmp(0))
                                                    cBorder.OverdimValueH = S1tmp(1).Trim
                                                    bExit = False
                                                Case 2
                                                    cBorder.OverdimOptionL = Val(S1tmp(0))
                                                    cBorder.OverdimValueL = S1tmp(1).Trim
                                                    bExit = False
                                                Case 3
                                                    cBorder.OverdimOptionS = Val(S1tmp(0))
                                                    cBorder.OverdimValueS = S1tmp(1).Trim
                                                    bExit = True
                                            End Select

                                            iStep += 1
                                        End If
                                    End If
                                End If
                                If bExit = True Then Exit Do
                            Loop Until lineTXT Is Nothing

                        End If
                    End If

                Loop Until lineTXT Is Nothing

                oStreamReader.Close()
                ' True after a full read; sections missing from the file leave the matching
                ' cBorder fields unchanged.
                populateBorderInformations = True
            Catch ex As Exception
                populateBorderInformations = False
                ' Values assigned before the error remain on cBorder.
                If oStreamReader IsNot Nothing Then oStreamReader.Close()
            End Try
        End If
    End Function

End Module
