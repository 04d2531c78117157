' Reads and writes the hardware placement data stored under the library folder's Hardware tree,
' and fills WinForms combo boxes and UltraTree nodes from it. Each path starts from
' GetLibraryFolder, gets a trailing backslash if it lacks one, and then has a fixed subfolder
' appended, so all methods agree on where files live. Data is kept as ADO.NET DataSets saved as
' XML data plus an XSD schema: one shared file holds every named configuration as its own table,
' another holds a flat SettingPlacement list keyed by a clock-derived ID, and the Configurations,
' UserList and Placement folders hold one file pair per saved item. Methods that add rows first
' make sure the schema file exists, because the receiving table may exist only there. Most methods
' swallow exceptions and report failure through False, 0, Nothing or an empty list;
' GetPositionalParam reads instead one custom document property from a hardware model file.
Imports Infragistics.Win.UltraWinTree
Imports System.Windows.Forms
Imports CX_ICAOCommon
Imports System.IO
Imports System.Text
Imports System.Reflection

Module DataUtils

    ''' <summary>
    ''' Function that returns the positional param of an hardware model
    ''' </summary>
    ''' <param name="strHWLib">hardware library directory</param>
    ''' <param name="strHWName">hardware model file name</param>
    ''' <returns>the hardware positional param</returns>
    ''' <remarks></remarks>
    Public Function GetPositionalParam(ByVal strHWLib As String, ByVal strHWName As String) As String

        ' Returns the value of one custom document property of a hardware model file, or an empty
        ' string when the file is missing, the property is absent or any step throws. The property
        ' is read through the DSOFile interop assembly, which is loaded by reflection from the
        ' application's bin folder and driven late-bound through an Object variable, so the Open,
        ' CustomProperties and Close calls are resolved at run time.
        Dim result As String = ""

        'get the library folder
        Dim tFolder As String = GetLibraryFolder()
        ' A missing trailing backslash is added so the fixed subpath joins correctly: C:\Lib
        ' becomes C:\Lib\Hardware\Models\ rather than C:\LibHardware\Models\. The same guard opens
        ' almost every method below.
        If tFolder.EndsWith("\") = False Then
            tFolder = tFolder + "\"
        End If
        ' Model files are found at Hardware\Models\<strHWLib>\<strHWName> under the library
        ' folder; no extension is added, so strHWName must carry the file's own.
        tFolder = tFolder + "Hardware\Models\"

        'full path of the hw model
        Dim strFilePath As String = tFolder + strHWLib & "\" & strHWName

        'verify file
        If My.Computer.FileSystem.FileExists(strFilePath) Then
            'retrieves the hw model positional param
            Dim objDoc2 As Object = Nothing
            ' objDoc2 is declared before the Try so that the Catch can still close a document that
            ' was opened before the failure.
            Try
                'set the dsofile lib
                Dim templibFolder As String = GetAppFolder()
                If templibFolder.EndsWith("\") = False Then
                    templibFolder = templibFolder + "\"
                End If
                ' LoadFrom takes the assembly from the bin subfolder of the application folder
                ' rather than from the normal probing path, and CreateInstance then builds the
                ' properties object by its full type name; if loading fails or the type is not
                ' found, the next call throws and the Catch leaves the empty result.
                Dim PropAsm As Assembly = Assembly.LoadFrom(templibFolder + "bin\Interop.Dsofile.dll")

                'create the type
                objDoc2 = PropAsm.CreateInstance("DSOFile.OleDocumentPropertiesClass")

                objDoc2.Open(strFilePath, True, 2)

                ' Properties whose Type is 0 are skipped; the first one with the matching name
                ' supplies the result, and Exit For ends the scan so the Close call after the loop
                ' still runs.
                For Each Prop In objDoc2.CustomProperties
                    'If prop has a value
                    If Prop.Type <> 0 Then
                        'if prop name equals GARDENIAPosParam read the value
                        If Prop.Name = "GARDENIAPosParam" Then
                            result = Prop.Value
                            Exit For
                        End If
                    End If
                Next

                ' Closing releases the document opened above; the Catch repeats the Close inside
                ' its own Try so that a second failure during cleanup cannot leave the function.
                objDoc2.Close()
                objDoc2 = Nothing

            Catch ex As Exception
                Try
                    If Not objDoc2 Is Nothing Then
                        objDoc2.close()
                    End If
                Catch

                End Try
            End Try
        End If

        Return result

    End Function

    ''' <summary>
    ''' Fills the combo with the step values listed one per line in Hardware\Data\Steps.dat under
    ''' the library folder. The combo is cleared before the file check, so a missing file leaves it
    ''' empty and a read error leaves only the lines read before the failure.
    ''' </summary>
    Public Sub populateComboSteps(ByVal cCombo As ComboBox)

        Dim strFolder As String = GetLibraryFolder()
        If strFolder.EndsWith("\") = False Then
            strFolder = strFolder + "\"
        End If
        Dim strStepFile As String = strFolder + "Hardware\Data\Steps.dat"

        'removes all items from the combo
        cCombo.Items.Clear()

        'checks if exist the steps file
        If My.Computer.FileSystem.FileExists(strStepFile) = True Then
            'open the strSteps.dat file and reads it
            Try
                ' Encoding.Default reads the file in the system's ANSI code page; Using closes the
                ' reader even when the Catch below swallows an exception.
                Using oReader As New StreamReader(strStepFile, System.Text.Encoding.Default)
                    Dim strStep As String
                    ' ReadLine returns Nothing at end of file; the body skips that value and the
                    ' Until test then ends the loop.
                    Do
                        strStep = oReader.ReadLine
                        If strStep Is Nothing = False Then
                            ' Blank lines are skipped, and Val keeps only lines whose leading
                            ' numeric text is positive: "5" is added, while "0", "-2" and "abc"
                            ' (for which Val gives 0) are not. The trimmed text is added rather
                            ' than the parsed number, so "5 " appears as "5".
                            If strStep <> "" Then
                                'check if it is a number
                                If Val(strStep) > 0 Then
                                    cCombo.Items.Add(strStep.Trim)
                                End If
                            End If
                        End If
                    Loop Until strStep Is Nothing
                End Using
            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Adds one combo item per table in the shared configurations file, since each named
    ''' configuration is stored as its own table. The combo is not cleared here, so items already in
    ''' it remain; missing files or a read error add nothing.
    ''' </summary>
    Public Sub populateComboConfigNames(ByVal cCombo As ComboBox)
        'try to read all the configuration saved by the user into the xml file
        Try
            'gets files folder
            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If
            Dim strFileXSD As String = strFolder + "Hardware\Data\HWConfigurationsV14.xsd"
            Dim strFileXML As String = strFolder + "Hardware\Data\HWConfigurationsV14.xml"

            'if the xml and the xsd files exist
            If My.Computer.FileSystem.FileExists(strFileXSD) = True Then
                If My.Computer.FileSystem.FileExists(strFileXML) = True Then

                    'create a new dataset and reads the xml and xsd file into it
                    Dim DS As New DataSet
                    ' The XML is read before the schema, so its tables are first inferred from the
                    ' data itself and the schema file is then read into the same DataSet.
                    DS.ReadXml(strFileXML)
                    DS.ReadXmlSchema(strFileXSD)

                    'display dataset into the combobox
                    For i As Integer = 0 To DS.Tables.Count - 1
                        cCombo.Items.Add(DS.Tables(i).TableName)
                    Next
                End If
            End If

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Appends the given HWConfiguration items as rows of a table named strConfigName in the shared
    ''' configurations file and returns True, or False if any step throws. The schema file is
    ''' deleted and rewritten with only this table's nineteen columns, so afterwards the .xsd
    ''' describes just the table saved last, while the other configurations remain as data in the
    ''' XML that the readers infer by calling ReadXml first.
    ''' </summary>
    Public Function SaveHWConfiguration(ByVal strConfigName As String, ByVal cConfList As ArrayList, ByVal bPlacementOfSingleHW As Boolean) As Boolean

        Try
            'gets files folder
            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If
            Dim strFileXSD As String = strFolder + "Hardware\Data\HWConfigurationsV14.xsd"
            Dim strFileXML As String = strFolder + "Hardware\Data\HWConfigurationsV14.xml"

            'new dataset
            Dim DSOld As New DataSet

            'removes the dataset file if it already exists
            If My.Computer.FileSystem.FileExists(strFileXSD) = True Then
                My.Computer.FileSystem.DeleteFile(strFileXSD)
            End If

            'creates the dataset
            DSOld.DataSetName = "HWConfigurations"
            ' Columns.Add with only a name creates String columns, so every value below is stored
            ' as text, for example True for a Boolean field, and readers convert it back on
            ' assignment.
            DSOld.Tables.Add(strConfigName)
            DSOld.Tables(strConfigName).Columns.Add("Length")
            DSOld.Tables(strConfigName).Columns.Add("Thickness")
            DSOld.Tables(strConfigName).Columns.Add("Mode")
            DSOld.Tables(strConfigName).Columns.Add("StartDist")
            DSOld.Tables(strConfigName).Columns.Add("EndDist")
            DSOld.Tables(strConfigName).Columns.Add("Step")
            DSOld.Tables(strConfigName).Columns.Add("Elements")
            DSOld.Tables(strConfigName).Columns.Add("Optimized")
            DSOld.Tables(strConfigName).Columns.Add("RotX")
            DSOld.Tables(strConfigName).Columns.Add("RotY")
            DSOld.Tables(strConfigName).Columns.Add("RotZ")
            DSOld.Tables(strConfigName).Columns.Add("RotAngle")
            DSOld.Tables(strConfigName).Columns.Add("HWName")
            DSOld.Tables(strConfigName).Columns.Add("HWFile")
            DSOld.Tables(strConfigName).Columns.Add("HWLib")
            DSOld.Tables(strConfigName).Columns.Add("HWLibDir")
            DSOld.Tables(strConfigName).Columns.Add("PositionalParam")
            DSOld.Tables(strConfigName).Columns.Add("ZPosition")

            DSOld.Tables(strConfigName).Columns.Add("PlacedOfSingleHW")

            'write the dataset's schema on file
            DSOld.WriteXmlSchema(strFileXSD)

            'create a new dataset and reads the xml and xsd file into it
            Dim DS As New DataSet

            ' The existing XML is loaded when present so earlier configurations are kept; on the
            ' first save the table comes from the schema alone.
            If My.Computer.FileSystem.FileExists(strFileXML) = True Then
                DS.ReadXml(strFileXML)
            End If

            ' If strConfigName already exists in the XML, its rows stay and the new rows are
            ' appended after them; UpdateHWConfiguration is the method that replaces a table's
            ' rows.
            DS.ReadXmlSchema(strFileXSD)

            'creates a new row for the current element
            For i As Integer = 0 To cConfList.Count - 1
                ' Each element of cConfList is converted to HWConfiguration on assignment; an
                ' element of another type throws and the method returns False with the XML left
                ' unwritten, although the schema file has already been rewritten.
                Dim NewRow As DataRow = DS.Tables(strConfigName).NewRow

                'converts the ArrayList into a datarow
                Dim CurrentConf As HWConfiguration = cConfList(i)

                NewRow("Length") = CurrentConf.Length
                NewRow("Thickness") = CurrentConf.Thickness
                NewRow("Mode") = CurrentConf.Mode
                NewRow("StartDist") = CurrentConf.StartDistance
                NewRow("EndDist") = CurrentConf.EndDistance
                NewRow("Step") = CurrentConf.StepDist
                NewRow("Elements") = CurrentConf.Elements
                NewRow("Optimized") = CurrentConf.Optimized
                NewRow("RotX") = CurrentConf.RotationX
                NewRow("RotY") = CurrentConf.RotationY
                NewRow("RotZ") = CurrentConf.RotationZ
                NewRow("RotAngle") = CurrentConf.AngleRotation
                NewRow("HWName") = CurrentConf.HWName
                NewRow("HWFile") = CurrentConf.HWFileName
                NewRow("HWLibDir") = CurrentConf.HWDir
                ' These four fields are set inside their own Try blocks, so a failure while
                ' reading or storing one of them leaves that cell null instead of dropping the
                ' whole row.
                Try : NewRow("HWLib") = CurrentConf.HWLib : Catch ex As Exception : End Try

                Try : NewRow("PositionalParam") = CurrentConf.PositionalParam : Catch ex As Exception : End Try

                Try : NewRow("ZPosition") = CurrentConf.ZPosition : Catch ex As Exception : End Try

                ' The same flag goes on every row of the table; populateHWConfigs reads it back
                ' from each row, so the last row's value is the one it ends up with.
                Try : NewRow("PlacedOfSingleHW") = bPlacementOfSingleHW : Catch ex As Exception : End Try

                'add row into dataset
                DS.Tables(strConfigName).Rows.Add(NewRow)
            Next

            'write dataset into xml file
            DS.WriteXml(strFileXML)

            Return True
        Catch ex As Exception

            Return False
        End Try


    End Function

    ''' <summary>
    ''' Replaces all rows of an existing configuration table with the given items and rewrites the
    ''' XML; returns True only when both files exist and the write succeeds. A name with no matching
    ''' table makes DS.Tables return Nothing, the next call throws, and the result is False. The
    ''' schema file is not rewritten here.
    ''' </summary>
    Public Function UpdateHWConfiguration(ByVal strConfName As String, ByVal cConfList As ArrayList, ByVal bPlacementOfSingleHW As Boolean) As Boolean

        Dim bResult As Boolean = False

        'given a configuration name removes and add the current settings
        Try
            'gets files folder
            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If
            Dim strFileXSD As String = strFolder + "Hardware\Data\HWConfigurationsV14.xsd"
            Dim strFileXML As String = strFolder + "Hardware\Data\HWConfigurationsV14.xml"

            If My.Computer.FileSystem.FileExists(strFileXSD) = True Then
                If My.Computer.FileSystem.FileExists(strFileXML) = True Then

                    'create a new dataset and reads the xml and xsd file into it
                    Dim DS As New DataSet
                    DS.ReadXml(strFileXML)
                    DS.ReadXmlSchema(strFileXSD)

                    'removes the old table
                    For i As Integer = DS.Tables(strConfName).Rows.Count - 1 To 0 Step -1
                        ' Rows are walked from the last index down so that indices stay valid if
                        ' Delete takes a row out of the collection at once; rows that are only
                        ' marked Deleted are left out by WriteXml, so the old rows are absent from
                        ' the file in both cases.
                        DS.Tables(strConfName).Rows(i).Delete()
                    Next

                    'readd the table
                    For i As Integer = 0 To cConfList.Count - 1
                        Dim NewRow As DataRow = DS.Tables(strConfName).NewRow

                        'converts the ArrayList into a datarow
                        Dim CurrentConf As HWConfiguration = cConfList(i)

                        NewRow("Length") = CurrentConf.Length
                        NewRow("Thickness") = CurrentConf.Thickness
                        NewRow("Mode") = CurrentConf.Mode
                        NewRow("StartDist") = CurrentConf.StartDistance
                        NewRow("EndDist") = CurrentConf.EndDistance
                        NewRow("Step") = CurrentConf.StepDist
                        NewRow("Elements") = CurrentConf.Elements
                        NewRow("Optimized") = CurrentConf.Optimized
                        NewRow("RotX") = CurrentConf.RotationX
                        NewRow("RotY") = CurrentConf.RotationY
                        NewRow("RotZ") = CurrentConf.RotationZ
                        NewRow("RotAngle") = CurrentConf.AngleRotation
                        NewRow("HWName") = CurrentConf.HWName
                        NewRow("HWFile") = CurrentConf.HWFileName
                        Try : NewRow("HWLib") = CurrentConf.HWLib : Catch ex As Exception : End Try
                        NewRow("HWLibDir") = CurrentConf.HWDir
                        Try : NewRow("PositionalParam") = CurrentConf.PositionalParam : Catch ex As Exception : End Try
                        Try : NewRow("ZPosition") = CurrentConf.ZPosition : Catch ex As Exception : End Try

                        Try
                            ' The PlacedOfSingleHW column is added on demand, so a table whose
                            ' data and schema lack that column still receives the flag; the Catch
                            ' keeps a failure here from stopping the row from being added.
                            Dim lIdxBool As Integer = NewRow.Table.Columns.IndexOf("PlacedOfSingleHW")

                            If lIdxBool < 0 Then
                                NewRow.Table.Columns.Add("PlacedOfSingleHW")
                            End If

                            NewRow("PlacedOfSingleHW") = bPlacementOfSingleHW

                        Catch ex As Exception

                        End Try

                        'add row into dataset
                        DS.Tables(strConfName).Rows.Add(NewRow)

                    Next

                    'write dataset into xml file
                    DS.WriteXml(strFileXML)

                    bResult = True
                End If
            End If
        Catch ex As Exception
            bResult = False
        End Try

        Return bResult

    End Function

    ''' <summary>
    ''' Reports whether the shared configurations file has a table named strConfigName. The result
    ''' is preset to False, so missing files, no match and exceptions all give False, while Exit
    ''' Function on the first match returns the True assigned just before it.
    ''' </summary>
    Public Function HWConfigurationExist(ByVal strConfigName As String) As Boolean

        Try
            HWConfigurationExist = False

            'verify if the hw configuration already exists
            'gets files folder
            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If
            Dim strFileXSD As String = strFolder + "Hardware\Data\HWConfigurationsV14.xsd"
            Dim strFileXML As String = strFolder + "Hardware\Data\HWConfigurationsV14.xml"

            'if the xml and the xsd files exist
            If My.Computer.FileSystem.FileExists(strFileXSD) = True Then
                If My.Computer.FileSystem.FileExists(strFileXML) = True Then

                    'create a new dataset and reads the xml and xsd file into it
                    Dim DS As New DataSet
                    DS.ReadXml(strFileXML)
                    DS.ReadXmlSchema(strFileXSD)

                    'read all the tables names
                    For i As Integer = 0 To DS.Tables.Count - 1
                        If DS.Tables(i).TableName = strConfigName Then
                            HWConfigurationExist = True
                            Exit Function
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Removes the configuration table named strConfigName and writes back both the XML and the
    ''' schema from the DataSet, so the .xsd afterwards describes the tables that remain. Returns
    ''' True only when a table was removed and both writes succeeded.
    ''' </summary>
    Public Function DeleteConfiguration(ByVal strConfigName As String) As Boolean

        Try
            DeleteConfiguration = False

            'verify if the hw configuration already exists
            'gets files folder
            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If
            Dim strFileXSD As String = strFolder + "Hardware\Data\HWConfigurationsV14.xsd"
            Dim strFileXML As String = strFolder + "Hardware\Data\HWConfigurationsV14.xml"

            'if the xml and the xsd files exist
            If My.Computer.FileSystem.FileExists(strFileXSD) = True Then
                If My.Computer.FileSystem.FileExists(strFileXML) = True Then

                    'create a new dataset and reads the xml and xsd file into it
                    Dim DS As New DataSet
                    DS.ReadXml(strFileXML)
                    DS.ReadXmlSchema(strFileXSD)

                    'read all the tables names
                    For i As Integer = 0 To DS.Tables.Count - 1
                        ' RemoveAt shifts the later tables down one index, which does not affect
                        ' the loop because the function exits right after the writes.
                        If DS.Tables(i).TableName = strConfigName Then
                            'delete table
                            DS.Tables.RemoveAt(i)
                            DS.WriteXml(strFileXML)
                            DS.WriteXmlSchema(strFileXSD)
                            DeleteConfiguration = True
                            Exit Function
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Loads the rows of configuration table strName into cConfigs and the PlacedOfSingleHW flag
    ''' into bSingleHWplacement, returning True when the table is found. The list is reused rather
    ''' than rebuilt: all items but the first are removed, row 0 overwrites the first one, and new
    ''' HWConfiguration objects are appended for the other rows. With three items in the list and a
    ''' two-row table, items 2 and 1 are removed, row 0 fills the old item 0 and row 1 gets a new
    ''' object.
    ''' </summary>
    Public Function populateHWConfigs(ByVal strName As String, ByVal cConfigs As ArrayList, ByRef bSingleHWplacement As Boolean) As Boolean

        Dim bResult As Boolean = False

        Try
            'given a configuration name fills the configuration list
            'gets files folder
            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If
            Dim strFileXSD As String = strFolder + "Hardware\Data\HWConfigurationsV14.xsd"
            Dim strFileXML As String = strFolder + "Hardware\Data\HWConfigurationsV14.xml"

            If My.Computer.FileSystem.FileExists(strFileXSD) = True Then
                If My.Computer.FileSystem.FileExists(strFileXML) = True Then

                    'create a new dataset and reads the xml and xsd file into it
                    Dim DS As New DataSet
                    DS.ReadXml(strFileXML)
                    DS.ReadXmlSchema(strFileXSD)

                    'read all the tables names
                    For i As Integer = 0 To DS.Tables.Count - 1
                        If DS.Tables(i).TableName = strName Then
                            'removes all items but the first one
                            For k As Integer = cConfigs.Count - 1 To 1 Step -1
                                cConfigs.RemoveAt(k)
                            Next


                            'fills the configuration array list
                            For ik As Integer = 0 To DS.Tables(i).Rows.Count - 1
                                'create a new configuration item if necessary
                                If cConfigs.Count - 1 < ik Then
                                    'create a new configuration item
                                    Dim NewConfig As New HWConfiguration
                                    ' A new item is added exactly when the row index reaches the
                                    ' list count, so ik addresses an existing item on the next
                                    ' line.
                                    cConfigs.Add(NewConfig)
                                End If

                                'shortcuts to the current config and config row
                                Dim ConfToFill As HWConfiguration = cConfigs(ik)
                                Dim ConfRow As DataRow = DS.Tables(i).Rows(ik)

                                ' Values come back as stored text and are converted implicitly to
                                ' each property's type; a cell that cannot be converted, such as a
                                ' null value, throws and ends the load with False.
                                ConfToFill.Length = ConfRow("Length")
                                ConfToFill.Mode = ConfRow("Mode")
                                ConfToFill.StartDistance = ConfRow("StartDist")
                                ConfToFill.EndDistance = ConfRow("EndDist")
                                ConfToFill.StepDist = ConfRow("Step")
                                ConfToFill.Elements = ConfRow("Elements")
                                ConfToFill.Optimized = ConfRow("Optimized")
                                ConfToFill.RotationX = ConfRow("RotX")
                                ConfToFill.RotationY = ConfRow("RotY")
                                ConfToFill.RotationZ = ConfRow("RotZ")
                                ConfToFill.AngleRotation = ConfRow("RotAngle")
                                ConfToFill.HWName = ConfRow("HWName")
                                ConfToFill.HWFileName = ConfRow("HWFile")
                                ConfToFill.HWDir = ConfRow("HWLibDir")

                                ' These reads are wrapped so a missing column or unconvertible
                                ' value leaves the property at its previous value.
                                ' bSingleHWplacement is reassigned on each row, so the last row
                                ' decides it, and it keeps the caller's value when the column is
                                ' absent.
                                Try : ConfToFill.PositionalParam = ConfRow("PositionalParam") : Catch ex As Exception : End Try

                                Try : ConfToFill.Thickness = ConfRow("Thickness") : Catch ex As Exception : End Try
                                Try : ConfToFill.ZPosition = ConfRow("ZPosition") : Catch ex As Exception : End Try
                                Try : bSingleHWplacement = ConfRow("PlacedOfSingleHW") : Catch ex As Exception : End Try

                            Next

                            bResult = True
                            Return bResult
                        End If
                    Next

                End If
            End If
        Catch ex As Exception
            bResult = False
        End Try

        Return bResult

    End Function

    ''' <summary>
    ''' Appends one SettingPlacement row holding the placement fields of cHWConfig under the display
    ''' name strConfigName, with a new ID taken from the clock. The schema is created only if its
    ''' file is missing, and existing rows are loaded first, so the file grows by one row per call;
    ''' returns False if any step throws.
    ''' </summary>
    Public Function SaveHWSettingList(ByVal strConfigName As String, ByVal cHWConfig As HWConfiguration) As Boolean

        'get the current date
        Dim lDate As Long = DateTime.Now.Ticks / 60

        ' lDate above comes from DateTime.Now.Ticks, which counts 100-nanosecond intervals,
        ' divided by 60 in floating point and rounded back to Long, so it rises by about 166,667
        ' per second; calls close enough together give the same ID, and the lookups by ID take the
        ' first matching row.
        Try
            'gets files folder
            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If
            Dim strFileXSD As String = strFolder + "Hardware\Data\HWSettingListV14.xsd"
            Dim strFileXML As String = strFolder + "Hardware\Data\HWSettingListV14.xml"

            'create a new dataset and reads the xml and xsd file into it
            Dim DS As New DataSet

            'ds user list dosn't exist create it
            'and read the xml file
            If My.Computer.FileSystem.FileExists(strFileXSD) = False Then
                ' DS only produces the schema file on first use; the rows go into DSold, which
                ' reads that schema back below.
                DS.DataSetName = "HWSettingList"
                DS.Tables.Add("SettingPlacement")
                DS.Tables("SettingPlacement").Columns.Add("ID")
                DS.Tables("SettingPlacement").Columns.Add("Name")
                DS.Tables("SettingPlacement").Columns.Add("Mode")
                DS.Tables("SettingPlacement").Columns.Add("StartDist")
                DS.Tables("SettingPlacement").Columns.Add("EndDist")
                DS.Tables("SettingPlacement").Columns.Add("Step")
                DS.Tables("SettingPlacement").Columns.Add("Elements")
                DS.Tables("SettingPlacement").Columns.Add("Optimized")
                DS.Tables("SettingPlacement").Columns.Add("RotX")
                DS.Tables("SettingPlacement").Columns.Add("RotY")
                DS.Tables("SettingPlacement").Columns.Add("RotZ")
                DS.Tables("SettingPlacement").Columns.Add("RotAngle")

                'write the dataset's schema on file
                DS.WriteXmlSchema(strFileXSD)
            End If

            Dim DSold As New DataSet

            ' Existing rows are read before the schema; without an XML file the SettingPlacement
            ' table comes from the schema alone.
            If My.Computer.FileSystem.FileExists(strFileXML) = True Then
                DSold.ReadXml(strFileXML)
            End If

            DSold.ReadXmlSchema(strFileXSD)

            'creates a new row for the need configNamepoint
            Dim NewRow As DataRow = Nothing

            NewRow = DSold.Tables("SettingPlacement").NewRow

            ' ID and Name are the values populateTreeSettingList shows and that
            ' getSingleHWSetting, RemoveSingleHWSetting and GetHWSettingID look up.
            NewRow("ID") = lDate
            NewRow("Name") = strConfigName
            NewRow("Mode") = cHWConfig.Mode
            NewRow("StartDist") = cHWConfig.StartDistance
            NewRow("EndDist") = cHWConfig.EndDistance
            NewRow("Step") = cHWConfig.StepDist
            NewRow("Elements") = cHWConfig.Elements
            NewRow("Optimized") = cHWConfig.Optimized
            NewRow("RotX") = cHWConfig.RotationX
            NewRow("RotY") = cHWConfig.RotationY
            NewRow("RotZ") = cHWConfig.RotationZ
            NewRow("RotAngle") = cHWConfig.AngleRotation

            'add row into dataset
            DSold.Tables("SettingPlacement").Rows.Add(NewRow)

            'write dataset into xml file
            DSold.WriteXml(strFileXML)

            Return True
        Catch ex As Exception

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Replaces the setting with ID lID by removing it through RemoveSingleHWSetting and appending
    ''' a fresh row with the same ID, so an updated setting moves to the end of the row order. The
    ''' removal result is ignored: if no row had that ID, this just adds one. The rest follows
    ''' SaveHWSettingList, keeping the caller's ID instead of making a new one.
    ''' </summary>
    Public Function UpdateHWSettingList(ByVal strConfigName As String, ByVal lID As Long, ByVal cHWConfig As HWConfiguration) As Boolean

        'removes the setting with same id
        RemoveSingleHWSetting(lID)

        Try
            'gets files folder
            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If
            Dim strFileXSD As String = strFolder + "Hardware\Data\HWSettingListV14.xsd"
            Dim strFileXML As String = strFolder + "Hardware\Data\HWSettingListV14.xml"

            'create a new dataset and reads the xml and xsd file into it
            Dim DS As New DataSet

            'ds user list dosn't exist create it
            'and read the xml file
            If My.Computer.FileSystem.FileExists(strFileXSD) = False Then
                DS.DataSetName = "HWSettingList"
                DS.Tables.Add("SettingPlacement")
                DS.Tables("SettingPlacement").Columns.Add("ID")
                DS.Tables("SettingPlacement").Columns.Add("Name")
                DS.Tables("SettingPlacement").Columns.Add("Mode")
                DS.Tables("SettingPlacement").Columns.Add("StartDist")
                DS.Tables("SettingPlacement").Columns.Add("EndDist")
                DS.Tables("SettingPlacement").Columns.Add("Step")
                DS.Tables("SettingPlacement").Columns.Add("Elements")
                DS.Tables("SettingPlacement").Columns.Add("Optimized")
                DS.Tables("SettingPlacement").Columns.Add("RotX")
                DS.Tables("SettingPlacement").Columns.Add("RotY")
                DS.Tables("SettingPlacement").Columns.Add("RotZ")
                DS.Tables("SettingPlacement").Columns.Add("RotAngle")

                'write the dataset's schema on file
                DS.WriteXmlSchema(strFileXSD)
            End If

            Dim DSold As New DataSet

            If My.Computer.FileSystem.FileExists(strFileXML) = True Then
                DSold.ReadXml(strFileXML)
            End If

            DSold.ReadXmlSchema(strFileXSD)

            'creates a new row for the need config point
            Dim NewRow As DataRow = Nothing

            NewRow = DSold.Tables("SettingPlacement").NewRow

            NewRow("ID") = lID
            NewRow("Name") = strConfigName
            NewRow("Mode") = cHWConfig.Mode
            NewRow("StartDist") = cHWConfig.StartDistance
            NewRow("EndDist") = cHWConfig.EndDistance
            NewRow("Step") = cHWConfig.StepDist
            NewRow("Elements") = cHWConfig.Elements
            NewRow("Optimized") = cHWConfig.Optimized
            NewRow("RotX") = cHWConfig.RotationX
            NewRow("RotY") = cHWConfig.RotationY
            NewRow("RotZ") = cHWConfig.RotationZ
            NewRow("RotAngle") = cHWConfig.AngleRotation

            'add row into dataset
            DSold.Tables("SettingPlacement").Rows.Add(NewRow)

            'write dataset into xml file
            DSold.WriteXml(strFileXML)

            Return True
        Catch ex As Exception

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds one child node to cLibNode for each SettingPlacement row, keyed "ID_" followed by the
    ''' row's ID and showing the setting name. Existing children are not cleared first; an exception
    ''' stops further nodes from being added and keeps those already added.
    ''' </summary>
    Public Sub populateTreeSettingList(ByVal cLibNode As UltraTreeNode)

        'given a node object fill it with the setting list element
        Try
            'gets files folder
            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If
            Dim strFileXSD As String = strFolder + "Hardware\Data\HWSettingListV14.xsd"
            Dim strFileXML As String = strFolder + "Hardware\Data\HWSettingListV14.xml"

            'if the xml and the xsd files exist
            If My.Computer.FileSystem.FileExists(strFileXSD) = True Then
                If My.Computer.FileSystem.FileExists(strFileXML) = True Then
                    'create a new dataset and reads the xml and xsd file into it
                    Dim DS As New DataSet
                    DS.ReadXml(strFileXML)
                    DS.ReadXmlSchema(strFileXSD)

                    Dim rowCurrent As DataRow = Nothing

                    'read all the rows
                    For i As Integer = 0 To DS.Tables("SettingPlacement").Rows.Count - 1
                        Dim cFirstLeftNode As UltraTreeNode
                        rowCurrent = DS.Tables("SettingPlacement").Rows(i)
                        ' The ID is embedded in the key, so a node identifies its row by number
                        ' even when two settings share a name.
                        cFirstLeftNode = cLibNode.Nodes.Add("ID_" & rowCurrent("ID"), CStr(rowCurrent("Name")))
                        ' The image at index 1 of the tree control's ImageList goes on the left,
                        ' so that list must hold at least two images or the exception ends the
                        ' loop.
                        cFirstLeftNode.LeftImages.Add(cLibNode.Control.ImageList.Images.Item(1))

                    Next

                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns a new HWConfiguration filled from the first SettingPlacement row whose ID equals
    ''' lID, or Nothing when the files are missing, no row matches or an error occurs. Only the
    ''' placement fields stored by SaveHWSettingList are set; the name and hardware fields keep the
    ''' defaults of a new HWConfiguration.
    ''' </summary>
    Public Function getSingleHWSetting(ByVal lID As Long) As HWConfiguration

        'given a Id read into the xml file
        Try
            'gets files folder
            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If
            Dim strFileXSD As String = strFolder + "Hardware\Data\HWSettingListV14.xsd"
            Dim strFileXML As String = strFolder + "Hardware\Data\HWSettingListV14.xml"

            'if the xml and the xsd files exist
            If My.Computer.FileSystem.FileExists(strFileXSD) = True Then
                If My.Computer.FileSystem.FileExists(strFileXML) = True Then
                    'create a new dataset and reads the xml and xsd file into it
                    Dim DS As New DataSet
                    DS.ReadXml(strFileXML)
                    DS.ReadXmlSchema(strFileXSD)

                    Dim rowCurrent As DataRow = Nothing

                    'read all the rows
                    For i As Integer = 0 To DS.Tables("SettingPlacement").Rows.Count - 1
                        rowCurrent = DS.Tables("SettingPlacement").Rows(i)
                        ' The ID cell holds text, and the comparison with the Long argument relies
                        ' on VB's late-bound conversion between the two.
                        If rowCurrent("ID") = lID Then
                            Dim cHWConfig As New HWConfiguration

                            'fills the configuration
                            cHWConfig.Mode = rowCurrent("Mode")
                            cHWConfig.StartDistance = rowCurrent("StartDist")
                            cHWConfig.EndDistance = rowCurrent("EndDist")
                            cHWConfig.StepDist = rowCurrent("Step")
                            cHWConfig.Elements = rowCurrent("Elements")
                            cHWConfig.Optimized = rowCurrent("Optimized")
                            cHWConfig.RotationX = rowCurrent("RotX")
                            cHWConfig.RotationY = rowCurrent("RotY")
                            cHWConfig.RotationZ = rowCurrent("RotZ")
                            cHWConfig.AngleRotation = rowCurrent("RotAngle")

                            getSingleHWSetting = cHWConfig
                            Exit Function
                        End If
                    Next
                End If
            End If

            Return Nothing
        Catch ex As Exception

            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Deletes the first SettingPlacement row whose ID equals lID and writes back both files;
    ''' returns True only in that case, and False when nothing matched, the files are missing or an
    ''' error occurred.
    ''' </summary>
    Public Function RemoveSingleHWSetting(ByVal lID As Long) As Boolean

        'given a Id read into the xml file
        Try
            'gets files folder
            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If
            Dim strFileXSD As String = strFolder + "Hardware\Data\HWSettingListV14.xsd"
            Dim strFileXML As String = strFolder + "Hardware\Data\HWSettingListV14.xml"

            'if the xml and the xsd files exist
            If My.Computer.FileSystem.FileExists(strFileXSD) = True Then
                If My.Computer.FileSystem.FileExists(strFileXML) = True Then
                    'create a new dataset and reads the xml and xsd file into it
                    Dim DS As New DataSet
                    DS.ReadXml(strFileXML)
                    DS.ReadXmlSchema(strFileXSD)

                    Dim rowCurrent As DataRow = Nothing

                    'read all the rows
                    For i As Integer = 0 To DS.Tables("SettingPlacement").Rows.Count - 1
                        rowCurrent = DS.Tables("SettingPlacement").Rows(i)
                        If rowCurrent("ID") = lID Then
                            ' The loop is left right after the writes, so marking the row deleted
                            ' cannot disturb the iteration; a second row with the same ID stays in
                            ' the file.
                            rowCurrent.Delete()
                            DS.WriteXml(strFileXML)
                            DS.WriteXmlSchema(strFileXSD)

                            RemoveSingleHWSetting = True
                            Exit Function
                        End If
                    Next
                End If
            End If

            Return False
        Catch ex As Exception

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Counts the SettingPlacement rows; 0 is returned alike for an empty table, for missing files
    ''' and for a read error.
    ''' </summary>
    Public Function GetHWSettingNumber() As Integer

        'reads the number of settings into the xml file
        Try
            'gets files folder
            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If
            Dim strFileXSD As String = strFolder + "Hardware\Data\HWSettingListV14.xsd"
            Dim strFileXML As String = strFolder + "Hardware\Data\HWSettingListV14.xml"

            'if the xml and the xsd files exist
            If My.Computer.FileSystem.FileExists(strFileXSD) = True Then
                If My.Computer.FileSystem.FileExists(strFileXML) = True Then
                    'create a new dataset and reads the xml and xsd file into it
                    Dim DS As New DataSet
                    DS.ReadXml(strFileXML)
                    DS.ReadXmlSchema(strFileXSD)

                    Dim rowCurrent As DataRow = Nothing

                    'count all the rows
                    Return DS.Tables("SettingPlacement").Rows.Count
                End If
            End If

            Return 0
        Catch ex As Exception

            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Finds the ID of the first setting whose name matches strName ignoring case, so "Grid A"
    ''' matches "grid a". Returns 0 when nothing matches, the files are missing, strName is Nothing
    ''' or an error occurs, so 0 also means not found.
    ''' </summary>
    Public Function GetHWSettingID(ByVal strName As String) As Long

        Dim result As Long = 0L

        'given a name read into the xml file
        Try
            'gets files folder
            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If
            Dim strFileXSD As String = strFolder + "Hardware\Data\HWSettingListV14.xsd"
            Dim strFileXML As String = strFolder + "Hardware\Data\HWSettingListV14.xml"

            'if the xml and the xsd files exist
            If My.Computer.FileSystem.FileExists(strFileXSD) = True Then
                If My.Computer.FileSystem.FileExists(strFileXML) = True Then
                    'create a new dataset and reads the xml and xsd file into it
                    Dim DS As New DataSet
                    DS.ReadXml(strFileXML)
                    DS.ReadXmlSchema(strFileXSD)

                    Dim rowCurrent As DataRow = Nothing

                    'read all the rows
                    For i As Integer = 0 To DS.Tables("SettingPlacement").Rows.Count - 1
                        rowCurrent = DS.Tables("SettingPlacement").Rows(i)
                        If rowCurrent("Name").ToString().ToLower() = strName.ToLower() Then
                            ' The column was created as "ID"; looking it up as "Id" still finds it
                            ' because DataColumnCollection falls back to a case-insensitive name
                            ' match. The text is converted to Long on assignment.
                            result = rowCurrent("Id")
                            'break loop and go out
                            Exit For
                        End If
                    Next
                End If
            End If

            Return result

        Catch ex As Exception

            Return 0L

        End Try
    End Function

    ''' <summary>
    ''' Rebuilds cNodeMain's children from the files in one data folder chosen by iType: 1 lists
    ''' user lists (*.xml in UserList, keys prefixed L_), 2 lists saved configurations (*.xmls in
    ''' Configurations, keys prefixed G_), and any other value leaves the node empty. Each key
    ''' carries the file's full path after its prefix, the form getHWConfigurationSetting accepts
    ''' once the prefix is removed, and the text is the file name without extension.
    ''' </summary>
    Public Sub PopulateTreeConfigurations(ByVal cNodeMain As UltraTreeNode, ByVal iType As Integer)

        'removes all items
        cNodeMain.Nodes.Clear()

        Dim cFirstLeftNode As UltraTreeNode

        'try to read all the configuration saved by the user into the xml file
        Try

            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If
            strFolder = strFolder & "Hardware\Data\"

            'check the directory where the user lists or the group configurations are saved
            Select Case iType
                Case 1
                    strFolder = strFolder & "UserList\"

                    Dim dirInfoList = New System.IO.DirectoryInfo(strFolder)

                    ' New DirectoryInfo never yields Nothing, so a missing folder surfaces instead
                    ' as an exception from GetFiles, which the inner Try catches, leaving the node
                    ' with no children.
                    If dirInfoList Is Nothing = False Then

                        'for each file in the above directory
                        Try
                            ' With a three-letter extension pattern, GetFiles also matches longer
                            ' extensions that begin with it, so *.xml here also lists any .xmls
                            ' files in this folder.
                            For Each Fl As System.IO.FileInfo In dirInfoList.GetFiles("*.xml")
                                ' Replace removes every occurrence of the extension text, so
                                ' Front.xml is shown as Front.
                                cFirstLeftNode = cNodeMain.Nodes.Add("L_" & Fl.FullName, Fl.Name.Replace(Fl.Extension, ""))
                                cFirstLeftNode.LeftImages.Add(cFirstLeftNode.Control.ImageList.Images.Item(2))
                            Next
                        Catch ex As Exception

                        End Try

                    End If

                Case 2
                    strFolder = strFolder & "Configurations\"

                    Dim dirInfoConfig = New System.IO.DirectoryInfo(strFolder)

                    If dirInfoConfig Is Nothing = False Then

                        'for each file in the above directory
                        Try
                            ' The *.xmls pattern has a four-letter extension and so matches only
                            ' that extension.
                            For Each Fl As System.IO.FileInfo In dirInfoConfig.GetFiles("*.xmls")
                                cFirstLeftNode = cNodeMain.Nodes.Add("G_" & Fl.FullName, Fl.Name.Replace(Fl.Extension, ""))
                                cFirstLeftNode.LeftImages.Add(cFirstLeftNode.Control.ImageList.Images.Item(2))
                            Next
                        Catch ex As Exception

                        End Try

                    End If
            End Select
            'end check on file
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fills the combo with a first entry from the Sn_NEWCONFIG resource, followed by the names of
    ''' the saved configuration files without extension. The resource entry is added before the Try,
    ''' so the combo holds at least that one item even when the folder is missing or unreadable.
    ''' </summary>
    Public Sub populateComboNEWConfigNames(ByVal cCombo As ComboBox)

        cCombo.Items.Clear()

        'add the new config to the combo
        cCombo.Items.Add(My.Resources.Sn_NEWCONFIG)

        'try to read all the configuration saved by the user into the xml file
        Try
            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If
            strFolder = strFolder & "Hardware\Data\Configurations\"

            Dim dirInfo = New System.IO.DirectoryInfo(strFolder)

            If dirInfo Is Nothing = False Then

                'for each file in the above directory
                Try
                    For Each Fl As System.IO.FileInfo In dirInfo.GetFiles("*.xmls")
                        cCombo.Items.Add(Fl.Name.Replace(Fl.Extension, ""))
                    Next
                Catch ex As Exception

                End Try

            End If
            'end check on file
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Lists the names of the panel placement files in Hardware\Data\Placement without extension;
    ''' GetPanelConfigurationSetting and SavePanelConfigurationSetting take names in this form and
    ''' add the folder and extension themselves. The combo is cleared first, so a missing folder
    ''' leaves it empty.
    ''' </summary>
    Public Sub populateComboConfigPanelNames(ByVal cCombo As ComboBox)
        'removes all items
        cCombo.Items.Clear()

        'try to read all the configuration saved by the user into the xml file
        Try

            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If
            strFolder = strFolder & "Hardware\Data\Placement\"

            Dim dirInfo = New System.IO.DirectoryInfo(strFolder)

            If dirInfo Is Nothing = False Then

                'for each file in the above directory
                Try
                    For Each Fl As System.IO.FileInfo In dirInfo.GetFiles("*.xml")
                        cCombo.Items.Add(Fl.Name.Replace(Fl.Extension, ""))
                    Next
                Catch ex As Exception

                End Try

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Loads a configuration group (.xmls with a .xsds schema, table Configuration) or a user list
    ''' (.xml with a .xsd schema, table UserList) from a full file path into a list of new
    ''' HWConfiguration items. The extension decides the schema file, the table and the NotInGrid
    ''' flag given to every item. An unknown extension returns Nothing through Exit Function,
    ''' missing files give an empty list, and an exception gives Nothing.
    ''' </summary>
    Public Function getHWConfigurationSetting(ByVal strFileName As String) As ArrayList

        Dim cReturn As ArrayList = Nothing
        Dim cConfList As New ArrayList
        Try
            Dim bNotInGrid As Boolean = False
            Dim strFileExt As String = ""
            Dim strTable As String = ""

            'checks if the file configuration is valid

            'configuration file or group file?
            If System.IO.Path.GetExtension(strFileName) = ".xmls" Then
                strFileExt = ".xsds"
                strTable = "Configuration"
                bNotInGrid = False
            ElseIf System.IO.Path.GetExtension(strFileName) = ".xml" Then
                strTable = "UserList"
                strFileExt = ".xsd"
                bNotInGrid = True
            Else
                'maybe wrong file extension exit
                Exit Function
            End If

            ' ChangeExtension replaces only the last extension, so C:\Data\Front.xmls is paired
            ' with C:\Data\Front.xsds.
            Dim strFileXSD As String = System.IO.Path.ChangeExtension(strFileName, strFileExt)
            Dim strFileXML As String = strFileName

            'see if exists both files
            If My.Computer.FileSystem.FileExists(strFileXSD) = True Then
                If My.Computer.FileSystem.FileExists(strFileXML) = True Then
                    'create a new dataset and reads the xml and xsd file into it
                    Dim DS As New DataSet
                    DS.ReadXml(strFileXML)
                    DS.ReadXmlSchema(strFileXSD)

                    Dim rowCurrent As DataRow = Nothing

                    'read all the rows names
                    For i As Integer = 0 To DS.Tables(strTable).Rows.Count - 1
                        rowCurrent = DS.Tables(strTable).Rows(i)

                        'create a new configuration item
                        Dim NewConfig As New HWConfiguration
                        NewConfig.NotInGrid = bNotInGrid

                        ' Length, Thickness, HWLib, PositionalParam and ZPosition are read inside
                        ' their own Try blocks because user lists saved by SaveUserList have no
                        ' Length, Thickness or HWLib columns, and those properties then keep their
                        ' defaults. The other columns are required, and a missing one ends the
                        ' load with Nothing.
                        NewConfig.Mode = rowCurrent("Mode")

                        'check if length and thickness are present
                        Try : NewConfig.Length = rowCurrent("Length") : Catch ex As Exception : End Try
                        Try : NewConfig.Thickness = rowCurrent("Thickness") : Catch ex As Exception : End Try

                        NewConfig.StartDistance = rowCurrent("StartDist")
                        NewConfig.EndDistance = rowCurrent("EndDist")
                        NewConfig.StepDist = rowCurrent("Step")
                        NewConfig.Elements = rowCurrent("Elements")
                        NewConfig.Optimized = rowCurrent("Optimized")
                        NewConfig.RotationX = rowCurrent("RotX")
                        NewConfig.RotationY = rowCurrent("RotY")
                        NewConfig.RotationZ = rowCurrent("RotZ")
                        NewConfig.AngleRotation = rowCurrent("RotAngle")
                        NewConfig.HWName = rowCurrent("HWName")
                        NewConfig.HWFileName = rowCurrent("HWFile")
                        Try : NewConfig.HWLib = rowCurrent("HWLib") : Catch ex As Exception : End Try
                        NewConfig.HWDir = rowCurrent("HWLibDir")
                        Try : NewConfig.PositionalParam = rowCurrent("PositionalParam") : Catch ex As Exception : End Try
                        Try : NewConfig.ZPosition = rowCurrent("ZPosition") : Catch ex As Exception : End Try

                        cConfList.Add(NewConfig)
                    Next
                End If

            End If

            ' cReturn is set only after the whole loop, so a failure on any row returns Nothing
            ' rather than a partial list.
            cReturn = cConfList
        Catch ex As Exception

            cReturn = Nothing

        End Try
        Return cReturn

    End Function

    ''' <summary>
    ''' Reports whether both the .xmls data file and the .xsds schema of a saved configuration exist
    ''' in Hardware\Data\Configurations. When either is missing no Return runs, so the function
    ''' gives False, the Boolean default.
    ''' </summary>
    Public Function DoesHWConfigurationExist(ByVal strConfigName As String) As Boolean

        Dim strFolder As String = GetLibraryFolder()
        If strFolder.EndsWith("\") = False Then
            strFolder = strFolder + "\"
        End If
        Dim strFileXSD As String = strFolder + "Hardware\Data\Configurations\" & strConfigName & ".xsds"
        Dim strFileXML As String = strFolder + "Hardware\Data\Configurations\" & strConfigName & ".xmls"

        If My.Computer.FileSystem.FileExists(strFileXML) = True Then
            If My.Computer.FileSystem.FileExists(strFileXSD) = True Then
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Saves cConfList as a standalone configuration pair named strConfigName, replacing any
    ''' earlier pair with that name, and returns False if any step throws. Unlike
    ''' SaveHWConfiguration nothing is merged in: both files are deleted, the schema is written
    ''' fresh and rows go into a DataSet loaded from it alone. The Configurations folder must
    ''' already exist; this method does not create it, and a missing folder makes the schema write
    ''' throw.
    ''' </summary>
    Public Function SaveHWConfigurationSetting(ByVal strConfigName As String, ByVal cConfList As ArrayList, ByVal bPlacementOfSingleHW As Boolean) As Boolean

        Try
            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If
            Dim strFileXSD As String = strFolder + "Hardware\Data\Configurations\" & strConfigName & ".xsds"
            Dim strFileXML As String = strFolder + "Hardware\Data\Configurations\" & strConfigName & ".xmls"

            If My.Computer.FileSystem.FileExists(strFileXML) = True Then
                My.Computer.FileSystem.DeleteFile(strFileXML)
            End If

            If My.Computer.FileSystem.FileExists(strFileXSD) = True Then
                My.Computer.FileSystem.DeleteFile(strFileXSD)
            End If

            Dim DSOld As New DataSet

            'creates the dataset
            DSOld.DataSetName = "Configurations"
            DSOld.Tables.Add("Configuration")
            DSOld.Tables("Configuration").Columns.Add("Length")
            DSOld.Tables("Configuration").Columns.Add("Thickness")
            DSOld.Tables("Configuration").Columns.Add("Mode")
            DSOld.Tables("Configuration").Columns.Add("StartDist")
            DSOld.Tables("Configuration").Columns.Add("EndDist")
            DSOld.Tables("Configuration").Columns.Add("Step")
            DSOld.Tables("Configuration").Columns.Add("Elements")
            DSOld.Tables("Configuration").Columns.Add("Optimized")
            DSOld.Tables("Configuration").Columns.Add("RotX")
            DSOld.Tables("Configuration").Columns.Add("RotY")
            DSOld.Tables("Configuration").Columns.Add("RotZ")
            DSOld.Tables("Configuration").Columns.Add("RotAngle")
            DSOld.Tables("Configuration").Columns.Add("HWName")
            DSOld.Tables("Configuration").Columns.Add("HWFile")
            DSOld.Tables("Configuration").Columns.Add("HWLib")
            DSOld.Tables("Configuration").Columns.Add("HWLibDir")
            DSOld.Tables("Configuration").Columns.Add("PositionalParam")
            DSOld.Tables("Configuration").Columns.Add("ZPosition")
            DSOld.Tables("Configuration").Columns.Add("PlacedOfSingleHW")

            'write the dataset's schema on file
            DSOld.WriteXmlSchema(strFileXSD)

            ' DS reads only the schema just written, so the saved file holds exactly the rows of
            ' cConfList.
            Dim DS As New DataSet

            'read the xsd file into it
            DS.ReadXmlSchema(strFileXSD)

            'creates a new row for the current element
            For i As Integer = 0 To cConfList.Count - 1
                Dim NewRow As DataRow = DS.Tables("Configuration").NewRow

                'converts the ArrayList into a datarow
                Dim CurrentConf As HWConfiguration = cConfList(i)

                NewRow("Length") = CurrentConf.Length
                NewRow("Thickness") = CurrentConf.Thickness
                NewRow("Mode") = CurrentConf.Mode
                NewRow("StartDist") = CurrentConf.StartDistance
                NewRow("EndDist") = CurrentConf.EndDistance
                NewRow("Step") = CurrentConf.StepDist
                NewRow("Elements") = CurrentConf.Elements
                NewRow("Optimized") = CurrentConf.Optimized
                NewRow("RotX") = CurrentConf.RotationX
                NewRow("RotY") = CurrentConf.RotationY
                NewRow("RotZ") = CurrentConf.RotationZ
                NewRow("RotAngle") = CurrentConf.AngleRotation
                NewRow("HWName") = CurrentConf.HWName
                NewRow("HWFile") = CurrentConf.HWFileName
                Try : NewRow("HWLib") = CurrentConf.HWLib : Catch ex As Exception : End Try
                NewRow("HWLibDir") = CurrentConf.HWDir
                ' PositionalParam and ZPosition are assigned without a Try here, so a failure on
                ' either ends the save with False after the old files were deleted.
                NewRow("PositionalParam") = CurrentConf.PositionalParam
                NewRow("ZPosition") = CurrentConf.ZPosition

                ' The flag is written on each row; getHWConfigurationSetting does not read this
                ' column back.
                Try : NewRow("PlacedOfSingleHW") = bPlacementOfSingleHW : Catch ex As Exception : End Try

                'add row into dataset
                DS.Tables("Configuration").Rows.Add(NewRow)
            Next

            'write dataset into xml file
            DS.WriteXml(strFileXML)

            Return True
        Catch ex As Exception

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads a panel placement pair by bare name from Hardware\Data\Placement into a list of
    ''' HWConfigSetting items, one per Configuration row, carrying its IDFace, IDVertex, IDDirection
    ''' and HWConfigFile values. Missing files give an empty list and any exception gives Nothing,
    ''' as cReturn is assigned only after the loop.
    ''' </summary>
    Public Function GetPanelConfigurationSetting(ByVal strFileName As String) As ArrayList

        Dim cReturn As ArrayList = Nothing
        Dim cConfList As New ArrayList
        Try

            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If
            Dim strFileXSD As String = strFolder + "Hardware\Data\Placement\" & strFileName & ".xsd"
            Dim strFileXML As String = strFolder + "Hardware\Data\Placement\" & strFileName & ".xml"

            If My.Computer.FileSystem.FileExists(strFileXSD) = True Then
                If My.Computer.FileSystem.FileExists(strFileXML) = True Then
                    'create a new dataset and reads the xml and xsd file into it
                    Dim DS As New DataSet
                    DS.ReadXml(strFileXML)
                    DS.ReadXmlSchema(strFileXSD)

                    Dim rowCurrent As DataRow = Nothing

                    'read all the rows names
                    For i As Integer = 0 To DS.Tables("Configuration").Rows.Count - 1
                        rowCurrent = DS.Tables("Configuration").Rows(i)

                        'create a new configuration item
                        Dim NewConfig As New HWConfigSetting
                        NewConfig.IDFace = rowCurrent("IDFace")
                        NewConfig.IDVertex = rowCurrent("IDVertex")
                        ' The HWConfigFile column fills the HWConfiguration property of the
                        ' setting, the reverse of the mapping in SavePanelConfigurationSetting.
                        NewConfig.HWConfiguration = rowCurrent("HWConfigFile")
                        NewConfig.IDDirection = rowCurrent("IDDirection")

                        cConfList.Add(NewConfig)
                    Next

                End If
            End If

            cReturn = cConfList
        Catch ex As Exception

            cReturn = Nothing
        End Try

        Return cReturn

    End Function

    ''' <summary>
    ''' Writes cConfList, a list of HWConfigSetting items, as the panel placement pair
    ''' strConfigName.xml and .xsd, creating the Placement folder when needed and replacing any
    ''' earlier pair of that name. Returns False if any step throws, including when the list holds
    ''' an element of another type.
    ''' </summary>
    Public Function SavePanelConfigurationSetting(ByVal strConfigName As String, ByVal cConfList As ArrayList) As Boolean

        Try
            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If

            If Directory.Exists(strFolder + "Hardware\Data\Placement\") = False Then
                Directory.CreateDirectory(strFolder + "Hardware\Data\Placement\")
            End If

            Dim strFileXSD As String = strFolder + "Hardware\Data\Placement\" & strConfigName & ".xsd"
            Dim strFileXML As String = strFolder + "Hardware\Data\Placement\" & strConfigName & ".xml"

            Dim DSOld As New DataSet

            ' The old files are removed before anything is written, so a failure after this point
            ' leaves no data file under that name.
            If My.Computer.FileSystem.FileExists(strFileXML) = True Then
                My.Computer.FileSystem.DeleteFile(strFileXML)
            End If

            If My.Computer.FileSystem.FileExists(strFileXSD) = True Then
                My.Computer.FileSystem.DeleteFile(strFileXSD)
            End If

            'creates the dataset
            DSOld.DataSetName = "Configurations"
            DSOld.Tables.Add("Configuration")
            DSOld.Tables("Configuration").Columns.Add("IDFace")
            DSOld.Tables("Configuration").Columns.Add("IDVertex")
            DSOld.Tables("Configuration").Columns.Add("IDDirection")
            DSOld.Tables("Configuration").Columns.Add("HWConfigFile")

            'write the dataset's schema on file
            DSOld.WriteXmlSchema(strFileXSD)

            'create a new dataset and reads the xsd file into it
            Dim DS As New DataSet

            'read the xsd file into it
            DS.ReadXmlSchema(strFileXSD)

            'creates a new row for the current element
            For i As Integer = 0 To cConfList.Count - 1
                Dim NewRow As DataRow = DS.Tables("Configuration").NewRow

                'converts the ArrayList into a datarow
                Dim CurrentConf As HWConfigSetting

                CurrentConf = cConfList(i)

                NewRow("IDFace") = CurrentConf.IDFace
                NewRow("IDVertex") = CurrentConf.IDVertex
                NewRow("IDDirection") = CurrentConf.IDDirection
                NewRow("HWConfigFile") = CurrentConf.HWConfiguration

                'add row into dataset
                DS.Tables("Configuration").Rows.Add(NewRow)
            Next

            'write dataset into xml file
            DS.WriteXml(strFileXML)

            Return True
        Catch ex As Exception

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reports whether both the .xml data file and the .xsd schema of the named user list exist in
    ''' Hardware\Data\UserList; otherwise the function ends without a Return and gives False.
    ''' </summary>
    Public Function DoesUserListExist(ByVal strUserListname As String) As Boolean

        Dim strFolder As String = GetLibraryFolder()
        If strFolder.EndsWith("\") = False Then
            strFolder = strFolder + "\"
        End If

        Dim strFileXSD As String = strFolder + "Hardware\Data\UserList\" & strUserListname & ".xsd"
        Dim strFileXML As String = strFolder + "Hardware\Data\UserList\" & strUserListname & ".xml"

        If My.Computer.FileSystem.FileExists(strFileXML) = True Then
            If My.Computer.FileSystem.FileExists(strFileXSD) = True Then
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Adds a child node for each user list file found in Hardware\Data\UserList, keyed "ID_" plus
    ''' the full file path and labelled with the file name without extension, using the image at
    ''' index 2. Existing children are kept, and a missing folder adds nothing because GetFiles
    ''' throws into the inner Catch.
    ''' </summary>
    Public Sub populateTreeUserList(ByVal cLibNode As UltraTreeNode)

        'given a node object fill it with the user list element
        Try
            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If
            strFolder = strFolder & "Hardware\Data\UserList\"

            'check if exists the directory where the UserList configuration are saved
            Dim dirInfo = New System.IO.DirectoryInfo(strFolder)

            If dirInfo Is Nothing = False Then
                'for each file in the above directory
                Try
                    For Each Fl As System.IO.FileInfo In dirInfo.GetFiles("*.xml")
                        Dim cFirstLeftNode As UltraTreeNode
                        cFirstLeftNode = cLibNode.Nodes.Add("ID_" & Fl.FullName, Fl.Name.Replace(Fl.Extension, ""))
                        cFirstLeftNode.LeftImages.Add(cLibNode.Control.ImageList.Images.Item(2))
                    Next
                Catch ex As Exception

                End Try

            End If
            'end check on file
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Loads a user list from the full path of its .xml file, taking the schema from the same path
    ''' with the extension changed, so C:\Lists\A.xml pairs with C:\Lists\A.xsd; ChangeExtension
    ''' adds the dot itself. Every column read here is required, so a row lacking PositionalParam or
    ''' ZPosition makes the method return Nothing. Length, Thickness and HWLib are not read,
    ''' matching what SaveUserList writes, and NotInGrid is left at its default.
    ''' </summary>
    Public Function GetUserList(ByVal strConfNameXML As String) As ArrayList

        Dim cReturn As ArrayList = Nothing
        Dim cConfList As New ArrayList
        Try

            'checks if the file configuration is valid

            Dim strFileXML As String = strConfNameXML

            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If
            Dim strFileXSD As String = System.IO.Path.ChangeExtension(strConfNameXML, "xsd")

            If My.Computer.FileSystem.FileExists(strFileXSD) = True Then
                If My.Computer.FileSystem.FileExists(strFileXML) = True Then
                    'create a new dataset and reads the xml and xsd file into it
                    Dim DS As New DataSet
                    DS.ReadXml(strFileXML)
                    DS.ReadXmlSchema(strFileXSD)

                    Dim rowCurrent As DataRow = Nothing

                    'read all the rows names
                    For i As Integer = 0 To DS.Tables("UserList").Rows.Count - 1
                        rowCurrent = DS.Tables("UserList").Rows(i)

                        'create a new configuration item
                        Dim NewConfig As New HWConfiguration
                        NewConfig.Mode = rowCurrent("Mode")
                        NewConfig.StartDistance = rowCurrent("StartDist")
                        NewConfig.EndDistance = rowCurrent("EndDist")
                        NewConfig.StepDist = rowCurrent("Step")
                        NewConfig.Elements = rowCurrent("Elements")
                        NewConfig.Optimized = rowCurrent("Optimized")
                        NewConfig.RotationX = rowCurrent("RotX")
                        NewConfig.RotationY = rowCurrent("RotY")
                        NewConfig.RotationZ = rowCurrent("RotZ")
                        NewConfig.AngleRotation = rowCurrent("RotAngle")
                        NewConfig.HWName = rowCurrent("HWName")
                        NewConfig.HWFileName = rowCurrent("HWFile")
                        NewConfig.HWDir = rowCurrent("HWLibDir")
                        NewConfig.PositionalParam = rowCurrent("PositionalParam")
                        NewConfig.ZPosition = rowCurrent("ZPosition")

                        cConfList.Add(NewConfig)
                    Next

                End If
            End If

            cReturn = cConfList
        Catch ex As Exception

            cReturn = Nothing

        End Try

        Return cReturn
    End Function

    ''' <summary>
    ''' Writes cConfList as the user list pair strUserListname.xml and .xsd in
    ''' Hardware\Data\UserList, creating the folder when needed and deleting any earlier pair first.
    ''' The table has fifteen columns, without Length, Thickness, HWLib or the placement flag, so
    ''' those fields of the items are not saved; returns False if any step throws.
    ''' </summary>
    Public Function SaveUserList(ByVal strUserListname As String, ByVal cConfList As ArrayList) As Boolean

        Try
            Dim strFolder As String = GetLibraryFolder()
            If strFolder.EndsWith("\") = False Then
                strFolder = strFolder + "\"
            End If

            If Directory.Exists(strFolder + "Hardware\Data\UserList\") = False Then
                Directory.CreateDirectory(strFolder + "Hardware\Data\UserList\")
            End If

            Dim strFileXSD As String = strFolder + "Hardware\Data\UserList\" & strUserListname & ".xsd"
            Dim strFileXML As String = strFolder + "Hardware\Data\UserList\" & strUserListname & ".xml"

            If My.Computer.FileSystem.FileExists(strFileXML) = True Then
                My.Computer.FileSystem.DeleteFile(strFileXML)
            End If

            If My.Computer.FileSystem.FileExists(strFileXSD) = True Then
                My.Computer.FileSystem.DeleteFile(strFileXSD)
            End If

            Dim DSOld As New DataSet

            'creates the dataset
            DSOld.DataSetName = "UserList"
            DSOld.Tables.Add("UserList")
            DSOld.Tables("UserList").Columns.Add("Mode")
            DSOld.Tables("UserList").Columns.Add("StartDist")
            DSOld.Tables("UserList").Columns.Add("EndDist")
            DSOld.Tables("UserList").Columns.Add("Step")
            DSOld.Tables("UserList").Columns.Add("Elements")
            DSOld.Tables("UserList").Columns.Add("Optimized")
            DSOld.Tables("UserList").Columns.Add("RotX")
            DSOld.Tables("UserList").Columns.Add("RotY")
            DSOld.Tables("UserList").Columns.Add("RotZ")
            DSOld.Tables("UserList").Columns.Add("RotAngle")
            DSOld.Tables("UserList").Columns.Add("HWName")
            DSOld.Tables("UserList").Columns.Add("HWFile")
            DSOld.Tables("UserList").Columns.Add("HWLibDir")
            DSOld.Tables("UserList").Columns.Add("PositionalParam")
            DSOld.Tables("UserList").Columns.Add("ZPosition")

            'write the dataset's schema on file
            DSOld.WriteXmlSchema(strFileXSD)

            'create a new dataset and reads the xsd file into it
            Dim DS As New DataSet

            'read the xsd file into it
            DS.ReadXmlSchema(strFileXSD)

            'creates a new row for the current element
            For i As Integer = 0 To cConfList.Count - 1
                ' Every element must be an HWConfiguration; the conversion on assignment throws
                ' otherwise, and the save returns False after the old files were already deleted.
                Dim NewRow As DataRow = DS.Tables("UserList").NewRow

                'converts the ArrayList into a datarow
                Dim CurrentConf As HWConfiguration = cConfList(i)

                NewRow("Mode") = CurrentConf.Mode
                NewRow("StartDist") = CurrentConf.StartDistance
                NewRow("EndDist") = CurrentConf.EndDistance
                NewRow("Step") = CurrentConf.StepDist
                NewRow("Elements") = CurrentConf.Elements
                NewRow("Optimized") = CurrentConf.Optimized
                NewRow("RotX") = CurrentConf.RotationX
                NewRow("RotY") = CurrentConf.RotationY
                NewRow("RotZ") = CurrentConf.RotationZ
                NewRow("RotAngle") = CurrentConf.AngleRotation
                NewRow("HWName") = CurrentConf.HWName
                NewRow("HWFile") = CurrentConf.HWFileName
                NewRow("HWLibDir") = CurrentConf.HWDir
                NewRow("PositionalParam") = CurrentConf.PositionalParam
                NewRow("ZPosition") = CurrentConf.ZPosition

                'add row into dataset
                DS.Tables("UserList").Rows.Add(NewRow)
            Next

            'write dataset into xml file
            DS.WriteXml(strFileXML)

            Return True
        Catch ex As Exception

            Return False
        End Try

    End Function

End Module
