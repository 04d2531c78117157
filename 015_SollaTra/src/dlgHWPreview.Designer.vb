<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgHWPreview
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgHWPreview))
        Dim CancelToolBarButton2 As devDept.Eyeshot.CancelToolBarButton = New devDept.Eyeshot.CancelToolBarButton("Cancel", devDept.Eyeshot.ToolBarButton.styleType.ToggleButton, True, True)
        Dim ProgressBar2 As devDept.Eyeshot.ProgressBar = New devDept.Eyeshot.ProgressBar(devDept.Eyeshot.ProgressBar.styleType.Circular, 0, "Idle", System.Drawing.Color.Black, System.Drawing.Color.Transparent, System.Drawing.Color.Green, 1, True, CancelToolBarButton2, False, 0.1, True)
        Dim BackgroundSettings1 As devDept.Graphics.BackgroundSettings = New devDept.Graphics.BackgroundSettings(devDept.Graphics.backgroundStyleType.LinearGradient, System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer)), System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer)), 0.75, Nothing, devDept.Graphics.colorThemeType.Auto, 0.33)
        Dim Camera2 As devDept.Eyeshot.Camera = New devDept.Eyeshot.Camera(New devDept.Geometry.Point3D(0, 0, 50), 600, New devDept.Geometry.Quaternion(0.08682408883346517, 0.15038373318043533, 0.492403876506104, 0.8528685319524434), devDept.Graphics.projectionType.Orthographic, 50, 2, False, 0.001)
        Dim HomeToolBarButton2 As devDept.Eyeshot.HomeToolBarButton = New devDept.Eyeshot.HomeToolBarButton("Home", devDept.Eyeshot.ToolBarButton.styleType.PushButton, True, True)
        Dim MagnifyingGlassToolBarButton2 As devDept.Eyeshot.MagnifyingGlassToolBarButton = New devDept.Eyeshot.MagnifyingGlassToolBarButton("Magnifying Glass", devDept.Eyeshot.ToolBarButton.styleType.ToggleButton, True, True)
        Dim ZoomWindowToolBarButton2 As devDept.Eyeshot.ZoomWindowToolBarButton = New devDept.Eyeshot.ZoomWindowToolBarButton("Zoom Window", devDept.Eyeshot.ToolBarButton.styleType.ToggleButton, True, True)
        Dim ZoomToolBarButton1 As devDept.Eyeshot.ZoomToolBarButton = New devDept.Eyeshot.ZoomToolBarButton("Zoom", devDept.Eyeshot.ToolBarButton.styleType.ToggleButton, True, True)
        Dim PanToolBarButton1 As devDept.Eyeshot.PanToolBarButton = New devDept.Eyeshot.PanToolBarButton("Pan", devDept.Eyeshot.ToolBarButton.styleType.ToggleButton, True, True)
        Dim RotateToolBarButton1 As devDept.Eyeshot.RotateToolBarButton = New devDept.Eyeshot.RotateToolBarButton("Rotate", devDept.Eyeshot.ToolBarButton.styleType.ToggleButton, True, True)
        Dim ZoomFitToolBarButton1 As devDept.Eyeshot.ZoomFitToolBarButton = New devDept.Eyeshot.ZoomFitToolBarButton("Zoom Fit", devDept.Eyeshot.ToolBarButton.styleType.PushButton, True, True)
        Dim ToolBar1 As devDept.Eyeshot.ToolBar = New devDept.Eyeshot.ToolBar(devDept.Eyeshot.ToolBar.positionType.HorizontalTopCenter, True, New devDept.Eyeshot.ToolBarButton() {HomeToolBarButton2, MagnifyingGlassToolBarButton2, ZoomWindowToolBarButton2, ZoomToolBarButton1, PanToolBarButton1, RotateToolBarButton1, ZoomFitToolBarButton1})
        Dim RotateSettings1 As devDept.Eyeshot.RotateSettings = New devDept.Eyeshot.RotateSettings(New devDept.Eyeshot.MouseButton(devDept.Eyeshot.mouseButtonsZPR.Middle, devDept.Eyeshot.modifierKeys.None), 10, True, 1, devDept.Eyeshot.rotationType.Trackball, devDept.Eyeshot.rotationCenterType.CursorLocation, New devDept.Geometry.Point3D(0, 0, 0), False)
        Dim ZoomSettings1 As devDept.Eyeshot.ZoomSettings = New devDept.Eyeshot.ZoomSettings(New devDept.Eyeshot.MouseButton(devDept.Eyeshot.mouseButtonsZPR.Middle, devDept.Eyeshot.modifierKeys.Shift), 25, True, devDept.Eyeshot.zoomStyleType.AtCursorLocation, False, 1.0R, System.Drawing.Color.DeepSkyBlue, devDept.Eyeshot.Camera.perspectiveFitType.Accurate, False, 10, True)
        Dim PanSettings1 As devDept.Eyeshot.PanSettings = New devDept.Eyeshot.PanSettings(New devDept.Eyeshot.MouseButton(devDept.Eyeshot.mouseButtonsZPR.Middle, devDept.Eyeshot.modifierKeys.Control), 25, True)
        Dim NavigationSettings1 As devDept.Eyeshot.NavigationSettings = New devDept.Eyeshot.NavigationSettings(devDept.Eyeshot.Camera.navigationType.Examine, New devDept.Eyeshot.MouseButton(devDept.Eyeshot.mouseButtonsZPR.Left, devDept.Eyeshot.modifierKeys.None), New devDept.Geometry.Point3D(-1000, -1000, -1000), New devDept.Geometry.Point3D(1000, 1000, 1000), 8, 50, 50)
        Dim SavedViewsManager1 As devDept.Eyeshot.Viewport.SavedViewsManager = New devDept.Eyeshot.Viewport.SavedViewsManager(8)
        Dim Viewport1 As devDept.Eyeshot.Viewport = New devDept.Eyeshot.Viewport(New System.Drawing.Point(0, 0), New System.Drawing.Size(509, 393), BackgroundSettings1, Camera2, New devDept.Eyeshot.ToolBar() {ToolBar1}, devDept.Eyeshot.displayType.Rendered, True, False, False, False, New devDept.Eyeshot.Grid() {}, False, RotateSettings1, ZoomSettings1, PanSettings1, NavigationSettings1, SavedViewsManager1, devDept.Eyeshot.viewType.Trimetric)
        Dim CoordinateSystemIcon1 As devDept.Eyeshot.CoordinateSystemIcon = New devDept.Eyeshot.CoordinateSystemIcon(System.Drawing.Color.Black, System.Drawing.Color.Red, System.Drawing.Color.Green, System.Drawing.Color.Blue, "Origin", "X", "Y", "Z", False, devDept.Eyeshot.coordinateSystemPositionType.BottomLeft, 37, False)
        Dim OriginSymbol1 As devDept.Eyeshot.OriginSymbol = New devDept.Eyeshot.OriginSymbol(10, devDept.Eyeshot.originSymbolStyleType.Ball, System.Drawing.Color.Black, System.Drawing.Color.Red, System.Drawing.Color.Green, System.Drawing.Color.Blue, "Origin", "X", "Y", "Z", True, Nothing, False)
        Dim ViewCubeIcon1 As devDept.Eyeshot.ViewCubeIcon = New devDept.Eyeshot.ViewCubeIcon(devDept.Eyeshot.coordinateSystemPositionType.TopRight, True, System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(69, Byte), Integer), CType(CType(0, Byte), Integer)), True, "FRONT", "BACK", "LEFT", "RIGHT", "TOP", "BOTTOM", System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer)), "S"c, "N"c, "W"c, "E"c, True, System.Drawing.Color.White, System.Drawing.Color.Black, 120, True, True, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, False)
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.LblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ViewportLayout1 = New devDept.Eyeshot.ViewportLayout()
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblCopyright = New System.Windows.Forms.Label()
        Me.CheckShowHWDrill = New System.Windows.Forms.RadioButton()
        Me.CheckShowHardware = New System.Windows.Forms.RadioButton()
        Me.CheckShowAll = New System.Windows.Forms.RadioButton()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusStrip.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.ViewportLayout1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LblStatus})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'LblStatus
        '
        resources.ApplyResources(Me.LblStatus, "LblStatus")
        Me.LblStatus.Name = "LblStatus"
        Me.LblStatus.Spring = True
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.BackgroundImage = Global.SollaTra.My.Resources.Resources.OKEWL
        Me.Panel2.Controls.Add(Me.ViewportLayout1)
        Me.Panel2.Controls.Add(Me.lblName)
        Me.Panel2.Controls.Add(Me.lblCopyright)
        Me.Panel2.Name = "Panel2"
        '
        'ViewportLayout1
        '
        resources.ApplyResources(Me.ViewportLayout1, "ViewportLayout1")
        Me.ViewportLayout1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ViewportLayout1.FastZPR = False
        Me.ViewportLayout1.Name = "ViewportLayout1"
        Me.ViewportLayout1.ProgressBar = ProgressBar2
        CoordinateSystemIcon1.LabelFont = New System.Drawing.Font("Tahoma", 8.25!)
        Viewport1.CoordinateSystemIcon = CoordinateSystemIcon1
        Viewport1.Legends = New devDept.Eyeshot.Legend(-1) {}
        OriginSymbol1.LabelFont = New System.Drawing.Font("Tahoma", 8.25!)
        Viewport1.OriginSymbol = OriginSymbol1
        ViewCubeIcon1.Font = Nothing
        ViewCubeIcon1.InitialRotation = New devDept.Geometry.Quaternion(0, 0, 0, 1)
        Viewport1.ViewCubeIcon = ViewCubeIcon1
        Me.ViewportLayout1.Viewports.Add(Viewport1)
        '
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
        '
        'lblCopyright
        '
        resources.ApplyResources(Me.lblCopyright, "lblCopyright")
        Me.lblCopyright.Name = "lblCopyright"
        '
        'CheckShowHWDrill
        '
        resources.ApplyResources(Me.CheckShowHWDrill, "CheckShowHWDrill")
        Me.CheckShowHWDrill.FlatAppearance.BorderSize = 0
        Me.CheckShowHWDrill.Image = Global.SollaTra.My.Resources.Resources._04_view_HOLE
        Me.CheckShowHWDrill.Name = "CheckShowHWDrill"
        Me.ToolTip.SetToolTip(Me.CheckShowHWDrill, resources.GetString("CheckShowHWDrill.ToolTip"))
        Me.CheckShowHWDrill.UseVisualStyleBackColor = True
        '
        'CheckShowHardware
        '
        resources.ApplyResources(Me.CheckShowHardware, "CheckShowHardware")
        Me.CheckShowHardware.FlatAppearance.BorderSize = 0
        Me.CheckShowHardware.Image = Global.SollaTra.My.Resources.Resources._03_view_HW
        Me.CheckShowHardware.Name = "CheckShowHardware"
        Me.ToolTip.SetToolTip(Me.CheckShowHardware, resources.GetString("CheckShowHardware.ToolTip"))
        Me.CheckShowHardware.UseVisualStyleBackColor = True
        '
        'CheckShowAll
        '
        resources.ApplyResources(Me.CheckShowAll, "CheckShowAll")
        Me.CheckShowAll.Checked = True
        Me.CheckShowAll.FlatAppearance.BorderSize = 0
        Me.CheckShowAll.FlatAppearance.CheckedBackColor = System.Drawing.Color.White
        Me.CheckShowAll.Image = Global.SollaTra.My.Resources.Resources._02_view_ALL
        Me.CheckShowAll.Name = "CheckShowAll"
        Me.CheckShowAll.TabStop = True
        Me.ToolTip.SetToolTip(Me.CheckShowAll, resources.GetString("CheckShowAll.ToolTip"))
        Me.CheckShowAll.UseVisualStyleBackColor = True
        '
        'dlgHWPreview
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CheckShowHWDrill)
        Me.Controls.Add(Me.CheckShowHardware)
        Me.Controls.Add(Me.CheckShowAll)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.StatusStrip)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgHWPreview"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        CType(Me.ViewportLayout1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents StatusStrip As StatusStrip
    Friend WithEvents LblStatus As ToolStripStatusLabel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents lblName As Label
    Friend WithEvents lblCopyright As Label
    Friend WithEvents ViewportLayout1 As devDept.Eyeshot.ViewportLayout
    Friend WithEvents CheckShowHWDrill As RadioButton
    Friend WithEvents CheckShowHardware As RadioButton
    Friend WithEvents CheckShowAll As RadioButton
    Friend WithEvents ToolTip As ToolTip
End Class
