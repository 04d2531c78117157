Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports Infragistics.Win

Friend Module HighDpiHelper
    ''' <summary>
    ''' Adjust all images on the form to the current DPI scale.
    ''' Recursively goes through all the controls inside a form or container.
    ''' </summary>
    ''' <param name="container">Form/Container to adjust</param>
    Public Sub AdjustControlImagesDpiScale(container As Control)
        ' This is a shared static Infragistics setting, so it applies to every Infragistics
        ' control from now on, not just this container.
        DpiUtilities.MaxInfragisticsDpiAwareness = InfragisticsDpiAwareness.DpiAware
        Dim dpiScale = GetDpiScale(container).Value
        AdjustControlImagesDpiScale(container.Controls, dpiScale)
    End Sub

    ''' <summary>
    ''' Get the current DPI scale relative to Windows default 96 DPI scale.
    ''' 96 DPI is a scale of 1.0 and represents 100%. The scale goes up from there.
    ''' For example 120 DPI would be a scale of 1.25 and represent 125%.
    ''' </summary>
    ''' <param name="Xscale">representing the current X axis DPI scale</param>
    ''' <param name="Yscale">representing the current Y axis DPI scale</param>
    Public Sub GetCurrentDpiScale(container As Control, ByRef Xscale As Single, ByRef Yscale As Single)
        Using gr As Graphics = container.CreateGraphics
            Xscale = gr.DpiX / 96F
            Yscale = gr.DpiY / 96F
        End Using
    End Sub

    ''' <summary>
    ''' Adjust/scale the specified image list to the current DPI scale.
    ''' </summary>
    ''' <param name="container">Parent container (or a control) used for DPi scale info</param>
    ''' <param name="cImageList">Image list to adjust</param>
    Public Sub AdjustImageListToDpiScale(container As Control, cImageList As ImageList)
        Dim dpiScale = GetDpiScale(container).Value
        ' At 100% the image list is left alone, so its images are not rebuilt for nothing.
        If CloseToOne(dpiScale) Then
            Exit Sub
        End If
        ' At 125%, a 16x16 image size becomes 20x20.
        cImageList.ImageSize = New System.Drawing.Size(cImageList.ImageSize.Width * dpiScale, cImageList.ImageSize.Height * dpiScale)
    End Sub
    ''' <summary>
    ''' Adjust/scale the specified toolstrip to the current DPI scale.
    ''' </summary>
    ''' <param name="container">Parent container (or a control) used for DPi scale info</param>
    ''' <param name="cTStrip">ToolStrip to adjust</param>
    Public Sub AdjustToolStripToDpiScale(container As Control, cTStrip As ToolStrip)
        Dim dpiScale = GetDpiScale(container).Value
        If CloseToOne(dpiScale) Then
            Exit Sub
        End If
        cTStrip.ImageScalingSize = New System.Drawing.Size(cTStrip.ImageScalingSize.Width * dpiScale, cTStrip.ImageScalingSize.Height * dpiScale)
        cTStrip.AutoSize = False
        ' With AutoSize off, the height must be scaled by hand: a height of 25 at 150% gives 37.5,
        ' which becomes 38.
        cTStrip.Height *= dpiScale
        ' In this case changing the ImageScalingSize alone does not change the height of the ToolBar
    End Sub
    ''' <summary>
    ''' Returns cSize unchanged at 100%; at 150%, 16x16 becomes 24x24.
    ''' </summary>
    Public Function GetIconSizeRespectDpiScale(container As Control, cSize As Size) As Size
        Dim dpiScale = GetDpiScale(container).Value
        If CloseToOne(dpiScale) Then
            Return cSize
        Else
            Return ScaleSize(cSize, dpiScale)
        End If

    End Function


#Region "Private Methods"

    Private Sub AdjustButtonImageDpiScale(button As ButtonBase, dpiScale As Single)
        Dim buttonImage As Image = button.Image
        If buttonImage Is Nothing Then
            Exit Sub
        End If
        button.Image = ScaleImage(buttonImage, dpiScale)
    End Sub

    ''' <summary>
    ''' Scale the icons associated with the supplied label to the current DPI scale.
    ''' </summary>
    ''' <param name="targetLabel">Label to adjust</param>
    ''' <param name="dpiScale">Dpi scale to apply</param>
    Private Sub AdjustLabelImageDpiScale(targetLabel As Label, dpiScale As Single)
        Dim labelImage As Image = targetLabel.Image
        If labelImage Is Nothing Then
            Exit Sub
        End If
        targetLabel.Image = ScaleImage(labelImage, dpiScale)
    End Sub
    ''' <summary>
    ''' Order matters because each matched control ends with Continue For, so its child controls are
    ''' never visited. Only controls that match none of the types below are searched recursively.
    ''' </summary>
    Private Sub AdjustControlImagesDpiScale(controls As Control.ControlCollection, dpiScale As Single)
        For Each ctrl As Control In controls
            ' Note: some controls inherit from others
            ' The order of these in relation to each other (and shown grouped, but may have other interveening ones)
            ' is critical to processing ordr. 
            ' When someting does not work or fails to scale particular icons, this is likely the issue.

            ' Display order:

            ' Buttons
            ' Label, PictureBox
            ' UltraTree
            ' ToolStrip
            ' UltraDropDownButton
            ' StatusStrip

            Try
                ' ButtonBase also covers CheckBox and RadioButton, so their images are scaled here
                ' too.
                Dim button As ButtonBase = TryCast(ctrl, ButtonBase)
                If button IsNot Nothing Then
                    AdjustButtonImageDpiScale(button, dpiScale)
                    Continue For
                End If
            Catch ex As Exception
            End Try

            ' If a branch throws after its type matched, its Continue For is skipped, so later
            ' type checks and the recursion still run on that control.
            Try
                Dim lbl As Label = TryCast(ctrl, Label)
                If lbl IsNot Nothing Then
                    AdjustLabelImageDpiScale(lbl, dpiScale)
                    Continue For
                End If
            Catch ex As Exception
            End Try

            Try
                Dim picBox As PictureBox = TryCast(ctrl, PictureBox)
                If picBox IsNot Nothing Then
                    AdjustPictureBoxDpiScale(picBox, dpiScale)
                    Continue For
                End If
            Catch ex As Exception
            End Try

            Try
                Dim myTree As Infragistics.Win.UltraWinTree.UltraTree = TryCast(ctrl, Infragistics.Win.UltraWinTree.UltraTree)
                If myTree IsNot Nothing Then
                    myTree.LeftImagesSize = New System.Drawing.Size(myTree.LeftImagesSize.Width * dpiScale, myTree.LeftImagesSize.Height * dpiScale)
                    ' The left images have just grown, so the item height is set to -1 instead of
                    ' keeping a fixed row height.
                    myTree.Override.ItemHeight = -1
                    Continue For
                End If
            Catch ex As Exception
            End Try

            Try
                Dim strip As ToolStrip = TryCast(ctrl, ToolStrip)
                If strip IsNot Nothing Then
                    ' AutoSize is switched on once so the strip resizes to the new image size. It
                    ' is then switched off so that size stays fixed.
                    strip.AutoSize = False
                    strip.ImageScalingSize = New System.Drawing.Size(strip.ImageScalingSize.Width * dpiScale, strip.ImageScalingSize.Height * dpiScale)
                    strip.AutoSize = True ' provato ora la funzione di ridimensionamento automatico
                    strip.AutoSize = False
                    Continue For
                End If
            Catch ex As Exception
            End Try

            Try
                Dim myDropDownButton As Infragistics.Win.Misc.UltraDropDownButton = TryCast(ctrl, Infragistics.Win.Misc.UltraDropDownButton)
                If myDropDownButton IsNot Nothing Then
                    myDropDownButton.ImageSize = New System.Drawing.Size(myDropDownButton.ImageSize.Width * dpiScale, myDropDownButton.ImageSize.Height * dpiScale)
                    Continue For
                End If
            Catch ex As Exception
            End Try

            Try
                Dim stStrip As StatusStrip = TryCast(ctrl, StatusStrip)
                If stStrip IsNot Nothing Then
                    stStrip.AutoSize = False
                    stStrip.ImageScalingSize = New System.Drawing.Size(stStrip.ImageScalingSize.Width * dpiScale, stStrip.ImageScalingSize.Height * dpiScale)
                    stStrip.AutoSize = True ' provato ora la funzione di ridimensionamento automatico
                    stStrip.AutoSize = False
                    Continue For
                End If
            Catch ex As Exception
            End Try

            ' Only unmatched controls, such as panels and group boxes, reach this point. Their
            ' children get the same scale.
            AdjustControlImagesDpiScale(ctrl.Controls, dpiScale)

        Next ctrl
    End Sub
    Private Sub AdjustPictureBoxDpiScale(targetPictureBox As PictureBox, dpiScale As Single)
        Dim currentImage As Object = targetPictureBox.Image
        If currentImage Is Nothing Then
            Exit Sub
        End If
        ' Only CenterImage pictures are redrawn. The other size modes are left untouched.
        If targetPictureBox.SizeMode = PictureBoxSizeMode.CenterImage Then
            targetPictureBox.Image = ScaleImage(targetPictureBox.Image, dpiScale)
        End If
    End Sub

    Private Function CloseToOne(dpiScale As Single) As Boolean
        ' The tolerance absorbs float error, so 96 DPI counts as exactly 1.0.
        Return Math.Abs(dpiScale - 1.0F) < 0.001
    End Function
    ''' <summary>
    ''' Only DpiX is read, so the horizontal scale is also used vertically. The Graphics is disposed
    ''' as soon as Value is first read.
    ''' </summary>
    Private Function GetDpiScale(targetControl As Control) As Lazy(Of Single)
        Return New Lazy(Of Single)(Function()
                                       Using graph As Graphics = targetControl.CreateGraphics()
                                           Return graph.DpiX / 96.0F
                                       End Using
                                   End Function)
    End Function

    Private Function ScaleImage(sourceImage As Image, dpiScale As Single) As Image
        Dim newSize As Size = ScaleSize(sourceImage.Size, dpiScale)
        Dim result As New Bitmap(newSize.Width, newSize.Height)
        Using g As Graphics = Graphics.FromImage(result)
            Dim mode As InterpolationMode = InterpolationMode.HighQualityBicubic
            ' From 2x upward, nearest neighbour copies whole pixels, so icon edges stay crisp
            ' instead of blurred.
            If dpiScale >= 2.0F Then
                mode = InterpolationMode.NearestNeighbor
            End If
            g.InterpolationMode = mode
            g.DrawImage(sourceImage, New Rectangle(New Point(), newSize))
        End Using
        ' Restituzione Valore
        Return result
    End Function
    Private Function ScaleSize(sourceSize As Size, scale As Single) As Size
        ' CInt rounds halves to even: at 1.5, a width of 13 gives 19.5 and becomes 20, while 11
        ' gives 16.5 and becomes 16.
        Return New Size(CInt((sourceSize.Width * scale)), CInt((sourceSize.Height * scale)))
    End Function

#End Region
End Module
