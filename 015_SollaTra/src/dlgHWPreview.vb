' Shows a 3D preview of one hardware model in a dialog. The caller sets the host application, the
' model folder and the model file name through write-only properties before the form loads,
' because the Load handler reads them. On Load the form restores its saved size and position,
' keeps itself over the host frame, builds the model path and passes it to showPreviewFile. That
' method loads up to two OBJ files, a component and its "_HWD" drill, into the Eyeshot viewport as
' block references. UpdatePreviewMode then sets which references are visible from three check
' boxes.
Imports System.IO
Imports System.Text
Imports devDept
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports HWTools
Imports Infragistics.Win.UltraWinEditors

Public Class dlgHWPreview

    Private m_strSelectedHW As String
    Private m_strSelectedHWDir As String

    ''' <summary>
    ''' Host application object; it is only used to read the frame rectangle when placing the
    ''' dialog.
    ''' </summary>
    Private m_cIZBaseApp As interop.ValvaVik.IZBaseApp

    Public Sub New()

        ' The active language is set before InitializeComponent, so it is already in place when
        ' the designer controls are created.
        Utils.setActiveLanguage()
        ' Chiamata richiesta da Progettazione di Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        ViewportLayout1.Unlock("EYESHOT-LICENSE-KEY-PLACEHOLDER")

        ' OpenGL rendering in Rendered mode, with thin edges and silhouettes and a visible toolbar
        ' and origin symbol.
        ViewportLayout1.Renderer = rendererType.OpenGL

        ViewportLayout1.ProgressBar.Visible = False
        ViewportLayout1.AutoHideLabels = True
        ViewportLayout1.AskForHardwareAcceleration = True
        ViewportLayout1.OriginSymbol.Visible = True
        ViewportLayout1.AnimateCamera = True
        ViewportLayout1.ToolBar.Visible = True
        ViewportLayout1.Rendered.SilhouetteThickness = 0.1
        ViewportLayout1.Rendered.EdgeThickness = 0.1
        ViewportLayout1.DisplayMode = displayType.Rendered

    End Sub


    ''' <summary>
    ''' Write-only inputs; set all three before the form loads, since nothing reads them later.
    ''' </summary>
    Public WriteOnly Property ICBaseApp As interop.ValvaVik.IZBaseApp
        Set(value As interop.ValvaVik.IZBaseApp)
            m_cIZBaseApp = value
        End Set
    End Property

    Public WriteOnly Property SelectedHWDir As String
        Set(value As String)
            m_strSelectedHWDir = value
        End Set
    End Property

    Public WriteOnly Property SelectedHW As String
        Set(value As String)
            m_strSelectedHW = value
        End Set
    End Property

    ''' <summary>
    ''' Set Dialog position 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDialogPosition()
        ' Each axis is checked on its own, and only an out-of-frame coordinate is recentred.
        ' Example: frame left 0, right 1000, dialog width 400, saved left 1200 gives 500 - 200 =
        ' 300. Any failure, such as an unset host application, is swallowed and leaves the
        ' restored position unchanged.
        Try
            Dim m_cIzFrame As interop.ValvaVik.IZFrame
            m_cIzFrame = m_cIZBaseApp.Frame
            ' Set Dialog position 
            Dim frameLeft As Integer
            Dim frameTop As Integer
            Dim frameRight As Integer
            Dim frameBottom As Integer
            Dim csttLeft As Integer
            Dim csttTop As Integer

            m_cIzFrame.GetWindowRect(frameLeft, frameTop, frameRight, frameBottom)

            csttLeft = Me.Left
            csttTop = Me.Top

            If (csttLeft < frameLeft) Or (csttLeft > frameRight) Then
                ' The Double result is converted to Integer on assignment, so half pixels are
                ' rounded.
                csttLeft = (frameLeft + frameRight) / 2 - Me.Width / 2
            End If

            If (csttTop > frameBottom) Or (csttTop < frameTop) Then
                csttTop = (frameTop + frameBottom) / 2 - Me.Height / 2
            End If
            Me.Left = csttLeft
            Me.Top = csttTop
        Catch ex As Exception
        End Try
    End Sub

    Private Sub dlgHWPreview_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        HighDpiHelper.AdjustControlImagesDpiScale(Me)

        ' Val parses the stored text. The current designer value is the default, so a first run
        ' keeps the designer layout.
        Me.Top = Val(GetSetting("JalsarioEng-HWPreview", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("JalsarioEng-HWPreview", "Dialog", "Left", Me.Left))
        Me.Width = Val(GetSetting("JalsarioEng-HWPreview", "Dialog", "Width", Me.Width))
        Me.Height = Val(GetSetting("JalsarioEng-HWPreview", "Dialog", "Height", Me.Height))

        ' Clamping runs after the saved values are applied, so a position saved on another screen
        ' is pulled back over the host window.
        SetDialogPosition()

        Dim strLibFolderPath As String
        Dim strHWFolder As String
        Dim strFile As String
        Dim strHWDir As String

        strLibFolderPath = Utils.GetLibraryFolder()

        ' A trailing backslash is ensured, so the path becomes library folder + "Hardware\Models\"
        ' + folder + "\" + file.
        If Not strLibFolderPath.EndsWith("\") Then
            strLibFolderPath = strLibFolderPath + "\"
        End If

        strHWFolder = strLibFolderPath + "Hardware\Models\"

        strHWDir = m_strSelectedHWDir

        ' Load file image
        strFile = strHWFolder + strHWDir + "\" + m_strSelectedHW
        ' The path is not checked here. showPreviewFile hides the viewport when nothing usable is
        ' found.
        showPreviewFile(strFile)

    End Sub

    ''' <summary>
    ''' Double-click refits the whole model in view.
    ''' </summary>
    Private Sub ViewportLayout1_DoubleClick(sender As Object, e As EventArgs) Handles ViewportLayout1.DoubleClick
        ViewportLayout1.ZoomFit()
        ViewportLayout1.Invalidate()
    End Sub

    ''' <summary>
    ''' The selected file itself is never read. Only OBJ files named after its base name are opened,
    ''' with dots changed to underscores. Example: "hinge.v2.dwg" leads to "hinge_v2.obj" and
    ''' "hinge_v2_HWD.obj" in the same folder.
    ''' </summary>
    Private Sub showPreviewFile(strFile As String)
        Cursor.Current = Cursors.WaitCursor
        ViewportLayout1.Clear()

        Dim strPath = Path.GetDirectoryName(strFile)
        Dim strModelFileName = Path.GetFileNameWithoutExtension(strFile)
        strModelFileName = strModelFileName.Replace(".", "_")

        Dim strObjModelFileName As String
        Dim strObjModelDrillFileName As String
        strObjModelFileName = strModelFileName + ".obj"
        strObjModelDrillFileName = strModelFileName + "_HWD.obj"

        ' Set by a successful component load, or as soon as a drill file exists, even if that file
        ' then fails to parse.
        Dim bValid As Boolean = False

        Try
            ' Load OBJ Model contains Hardware Component
            Dim strObjFileName = strPath + "\" + Encoding.ASCII.GetString(Encoding.Default.GetBytes(strObjModelFileName))
            ' The ANSI-to-ASCII round trip of the file name turns every non-ASCII byte into "?",
            ' and this replace turns each one into "_". The lookup therefore expects an underscore
            ' on disk in place of each such byte of the name; the folder is taken as it is.
            strObjFileName = strObjFileName.Replace("?", "_")
            Dim strObjDrillFileName = strPath + "\" + Encoding.ASCII.GetString(Encoding.Default.GetBytes(strObjModelDrillFileName))
            strObjDrillFileName = strObjDrillFileName.Replace("?", "_")

            If System.IO.File.Exists(strObjFileName) Then
                ' DoWork reads the file synchronously. When Result is False, no component blocks
                ' are created.
                Dim rmf As devDept.Eyeshot.Translators.ReadOBJ = New devDept.Eyeshot.Translators.ReadOBJ(strObjFileName)
                rmf.DoWork()

                If rmf.Result Then

                    bValid = True

                    Dim geometries As Eyeshot.Entities.Entity() = rmf.Entities
                    ' Materials are copied into the viewport so the "HWComponent" block, which
                    ' keeps the original entities, can render with them.
                    Dim localMaterials As devDept.Eyeshot.MaterialKeyedCollection = rmf.Materials

                    For Each material In localMaterials
                        ViewportLayout1.Materials.Add(material)
                    Next

                    ' Clones form a second, near-white, material-free copy of the model. It is
                    ' shown in drill mode so the red drill stands out against a neutral body.
                    Dim l As Integer = geometries.Length
                    Dim toBlock As Eyeshot.Entities.Entity() = Nothing
                    Array.Resize(toBlock, l)

                    For i = 0 To geometries.Length - 1
                        Dim g As Eyeshot.Entities.Entity = geometries(i)
                        Dim e = CType(g.Clone(), Eyeshot.Entities.Entity)
                        e.Color = Color.FromArgb(250, 250, 250, 250)
                        e.ColorMethod = Eyeshot.Entities.colorMethodType.byEntity
                        e.MaterialName = ""
                        toBlock(i) = e
                    Next


                    'Block for Light off
                    Dim fourLightOff As Block = New Block("HWCompLight")
                    fourLightOff.Entities.AddRange(toBlock)
                    ViewportLayout1.Blocks.Add(fourLightOff)

                    ' This reference is added first, so it is entity 0 when the component loads.
                    ' Each of the three references gets the same rotation of pi/2 about X through
                    ' the origin, which keeps them aligned.
                    Dim blRefLOff As BlockReference = New BlockReference(0, 0, 0, "HWCompLight", 0)
                    blRefLOff.Rotate(Math.PI / 2, New Vector3D(1, 0, 0), New Point3D(0, 0, 0))
                    blRefLOff.Color = Color.FromArgb(250, 250, 250, 250)
                    blRefLOff.ColorMethod = Eyeshot.Entities.colorMethodType.byEntity
                    ViewportLayout1.Entities.Add(blRefLOff)

                    'Block for Light On
                    Dim blockName As String = "HWComponent"
                    Dim block As Block = New Block(blockName)
                    ' The original entities are used here, not the clones, so they keep their
                    ' material names.
                    block.Entities.AddRange(geometries)
                    ViewportLayout1.Blocks.Add(block)

                    Dim blRef As BlockReference = New BlockReference(0, 0, 0, blockName, 0)
                    blRef.Rotate(Math.PI / 2, New Vector3D(1, 0, 0), New Point3D(0, 0, 0))
                    ViewportLayout1.Entities.Add(blRef)

                End If
            End If

            ' Load OBJ Model contains Hardware Drill
            Dim blkGrillRef As BlockReference
            blkGrillRef = Nothing
            If System.IO.File.Exists(strObjDrillFileName) Then
                ' Marked valid before parsing, so an existing but unreadable drill file still
                ' shows the viewport, possibly empty.
                bValid = True
                Dim rmf As devDept.Eyeshot.Translators.ReadOBJ = New devDept.Eyeshot.Translators.ReadOBJ(strObjDrillFileName)
                rmf.DoWork()

                If rmf.Result Then
                    Dim geometries As Eyeshot.Entities.Entity() = rmf.Entities
                    For i = 0 To geometries.Length - 1
                        Dim g As Eyeshot.Entities.Entity = geometries(i)
                        ' Alpha 90 makes the drill a semi-transparent red, so the component behind
                        ' it stays visible.
                        g.Color = Color.FromArgb(90, 255, 0, 0)
                        g.ColorMethod = Eyeshot.Entities.colorMethodType.byEntity
                    Next


                    'Block for Drill
                    Dim blockName As String = "HWDrill"
                    Dim blockgHole As Block = New Block(blockName)
                    blockgHole.Entities.AddRange(geometries)
                    ViewportLayout1.Blocks.Add(blockgHole)

                    blkGrillRef = New BlockReference(0, 0, 0, blockName, 0)
                    blkGrillRef.Rotate(Math.PI / 2, New Vector3D(1, 0, 0), New Point3D(0, 0, 0))
                    blkGrillRef.Color = Color.FromArgb(90, 255, 0, 0)
                    blkGrillRef.ColorMethod = Eyeshot.Entities.colorMethodType.byEntity
                    ViewportLayout1.Entities.Add(blkGrillRef)
                End If
            End If

            ' Regeneration errors are ignored. Visibility is applied before ZoomFit, and ZoomFit
            ' runs after the viewport is made visible.
            If bValid = True Then
                Try
                    ViewportLayout1.Entities.RegenAllCurved()
                Catch ex1 As Exception

                End Try
                UpdatePreviewMode()
                ViewportLayout1.Visible = True
                ViewportLayout1.BringToFront()
                ViewportLayout1.ZoomFit()
                ViewportLayout1.Invalidate()
            Else
                ViewportLayout1.Visible = False
            End If
        Catch ex As Exception
            ' Any load failure hides the viewport rather than showing a partial model.
            ViewportLayout1.Visible = False
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' One handler serves all three check boxes, and each change reapplies the whole visibility
    ''' state.
    ''' </summary>
    Private Sub CheckShowAll_CheckedChanged(sender As Object, e As EventArgs) Handles CheckShowAll.CheckedChanged, CheckShowHardware.CheckedChanged, CheckShowHWDrill.CheckedChanged
        UpdatePreviewMode()
    End Sub

    ''' <summary>
    ''' Only the first three entities are searched, matching the at most three references
    ''' showPreviewFile adds. Each is matched by block name, so the search does not depend on their
    ''' order. The CType assumes every entity is a BlockReference, which holds for what this dialog
    ''' adds.
    ''' </summary>
    Private Sub UpdatePreviewMode()
        If (ViewportLayout1.Visible = True) Then
            ' Nothing is loaded yet (the designer checks a mode before the Load).
            If ViewportLayout1.Entities.Count = 0 Then Exit Sub
            Dim blkComponent As BlockReference
            Dim blkLightOff As BlockReference
            Dim blkGrillRef As BlockReference
            blkLightOff = Nothing : blkComponent = Nothing : blkGrillRef = Nothing
            Dim blk As BlockReference

            blk = CType(ViewportLayout1.Entities(0), BlockReference)
            If blk.BlockName = "HWComponent" Then
                blkComponent = blk
            Else
                If blk.BlockName = "HWCompLight" Then
                    blkLightOff = blk
                Else
                    If blk.BlockName = "HWDrill" Then
                        blkGrillRef = blk
                    End If
                End If
            End If

            If ViewportLayout1.Entities.Count > 1 Then
                blk = CType(ViewportLayout1.Entities(1), BlockReference)
                If blk.BlockName = "HWComponent" Then
                    blkComponent = blk
                Else
                    If blk.BlockName = "HWCompLight" Then
                        blkLightOff = blk
                    Else
                        If blk.BlockName = "HWDrill" Then
                            blkGrillRef = blk
                        End If
                    End If
                End If
            End If

            If ViewportLayout1.Entities.Count > 2 Then
                blk = CType(ViewportLayout1.Entities(2), BlockReference)
                If blk.BlockName = "HWComponent" Then
                    blkComponent = blk
                Else
                    If blk.BlockName = "HWCompLight" Then
                        blkLightOff = blk
                    Else
                        If blk.BlockName = "HWDrill" Then
                            blkGrillRef = blk
                        End If
                    End If
                End If
            End If

            ' The three checks run in order, so if several are checked the later one wins. For
            ' example, ShowAll and HWDrill together end in drill mode. If none is checked, the
            ' current visibility is left as it is.
            If (CheckShowAll.Checked = True) Then
                ' Show all: the lit component with the drill.
                If blkLightOff IsNot Nothing Then blkLightOff.Visible = False
                If blkComponent IsNot Nothing Then blkComponent.Visible = True
                If blkGrillRef IsNot Nothing Then blkGrillRef.Visible = True
            End If

            If (CheckShowHardware.Checked = True) Then
                ' Hardware only: the drill is hidden.
                If blkLightOff IsNot Nothing Then blkLightOff.Visible = False
                If blkComponent IsNot Nothing Then blkComponent.Visible = True
                If blkGrillRef IsNot Nothing Then blkGrillRef.Visible = False
            End If

            If (CheckShowHWDrill.Checked = True) Then
                ' Drill mode: the white copy replaces the lit component.
                If blkComponent IsNot Nothing Then blkComponent.Visible = False
                If blkLightOff IsNot Nothing Then blkLightOff.Visible = True
                If blkGrillRef IsNot Nothing Then blkGrillRef.Visible = True
            End If

            ' Redraws the viewport so the new visibility is shown.
            ViewportLayout1.Invalidate()
        End If
    End Sub

End Class
