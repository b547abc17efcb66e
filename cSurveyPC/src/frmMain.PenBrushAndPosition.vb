' Handles the main form's pen, brush, size, position and stacking-order controls, and writes each
' edit into the item selected in the current design tools. Most handlers follow the same order:
' skip when bDisabledObjectPropertyEvent is set, change the item got from pGetCurrentDesignTools,
' take an undo snapshot, reload the panel with pObjectPropertyLoad, then repaint with
' pMapInvalidate. When optPropObjectSequence is checked, pen edits go to the first point of the
' sequence that holds the current point, and pObjectSetSequencePen first gives that point its own
' pen. pPenToolbarFill turns the pens listed in cboPropPenPattern into toolbar buttons, and a
' click on one sets the pen type just as picking it in the combo does. Most handlers catch and
' drop every exception, so a failed edit shows no message.
Imports cSurveyPC.cSurvey.Design.Items
Imports cSurveyPC.cSurvey.Design
Imports cSurveyPC.cSurvey
Imports cSurveyPC.cSurvey.Symbols
Imports cSurveyPC.cSurvey.Helper.Editor
Imports cSurveyPC.cSurvey.Helper
Imports cSurveyPC.cSurvey.ImportExport
Imports My.Resources
Imports My
Imports cSurveyPC.cSurvey.Layouts

Namespace cSurveyPC
Partial Public Class frmMain
    Inherits cForm

    ''' <summary>
    ''' Builds one 16 by 16 thumbnail button in tbPens for each non-custom pen in cboPropPenPattern,
    ''' so the combo must be filled before this runs. Any exception for a pen is dropped and that
    ''' pen simply gets no button.
    ''' </summary>
    Private Sub pPenToolbarFill()
        Dim oButton As ToolStripButton
        Dim oImage As Image
        Dim oRect As RectangleF
        Dim oG As Graphics
        Dim oThumbPen As cPen
        Dim iWidth As Integer = 16
        Dim iHeight As Integer = 16
        ' i starts at 1 and grows for every listed pen, including skipped custom ones, so each
        ' button is inserted at its pen's combo index plus one.
        Dim i As Int32 = 1
        For Each oPen As cPen In cboPropPenPattern.Items
            Try
                'show the pen only if it is linked to a style
                If oPen.Type <> cPen.PenTypeEnum.Custom Then
                    ' Each bitmap becomes the button's image and is kept by the button, so it is
                    ' not disposed here.
                    oImage = New Bitmap(iWidth, iHeight)
                    oRect = New RectangleF(0, 0, iWidth, iHeight)
                    oG = Graphics.FromImage(oImage)
                    oG.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
                    oG.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                    oG.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                    oG.FillRectangle(SystemBrushes.Window, oRect)
                    oG.DrawRectangle(SystemPens.Window, oRect.Left, oRect.Top, oRect.Width, oRect.Height)
                    ' The thumbnail is drawn from the survey's generic pen of the same type, not
                    ' from the listed pen, so the button shows the look that type resolves to.
                    Dim oGenericPen As cPen = oSurvey.EditPaintObjects.GenericPens.FromType(oPen.Type)
                    oThumbPen = New cPen(oSurvey)
                    oThumbPen.CopyFrom(oGenericPen)
                    ' A scale of 20 and five times the type's default width make the pattern
                    ' readable at this size; for example a default width of 0.1 gives 0.5.
                    oThumbPen.DecorationScale = 20
                    oThumbPen.Width = oCurrentOptions.GetPenDefaultWidth(oGenericPen.Type) * 5
                    ' Only dash decorations also get their spacing multiplied by the scale, so the
                    ' gaps grow with the dashes: a space of 10 becomes 200 at scale 20. Other
                    ' styles keep their spacing.
                    Select Case oGenericPen.DecorationStyle
                        Case cPen.DecorationStylesEnum.Dash
                            oThumbPen.DecorationSpacePercentage = oThumbPen.DecorationSpacePercentage * oThumbPen.DecorationScale
                    End Select
                    ' The thumbnail is 14 pixels square (16 minus 2) and is drawn at (1,1),
                    ' leaving a one-pixel border for the frame drawn below.
                    Dim oImg As Image = oThumbPen.GetThumbnailImage(oDefaultOptions, cItem.PaintOptionsEnum.None, cItem.SelectionModeEnum.None, oRect.Height - 2, oRect.Height - 2)
                    oG.DrawImageUnscaled(oImg, 1, 1)
                    oImg.Dispose()
                    ' The four gray lines stop one pixel short of each end, so the corner pixels
                    ' stay unpainted and the frame looks slightly rounded.
                    oG.DrawLine(Pens.LightGray, 1, 0, iWidth - 2, 0)
                    oG.DrawLine(Pens.LightGray, 0, 1, 0, iHeight - 2)
                    oG.DrawLine(Pens.LightGray, 1, iHeight - 1, iWidth - 2, iHeight - 1)
                    oG.DrawLine(Pens.LightGray, iWidth - 1, 1, iWidth - 1, iHeight - 2)
                    oG.Dispose()
                    oButton = New ToolStripButton
                    ' The name holds the type's numeric value, such as "btnPens_3". Removing any
                    ' item with that key first means a second fill replaces the button instead of
                    ' adding a copy.
                    oButton.Name = "btnPens_" & oGenericPen.Type.ToString("D")
                    tbPens.Items.RemoveByKey(oButton.Name)
                    oButton.Image = oImage
                    oButton.ToolTipText = oGenericPen.Name
                    oButton.DisplayStyle = ToolStripItemDisplayStyle.Image
                    ' The Tag keeps the pen type, which oPensItem_Click reads back to set the
                    ' type.
                    oButton.Tag = oPen.Type
                    tbPens.Items.Insert(i, oButton)
                    AddHandler oButton.Click, AddressOf oPensItem_Click
                End If
            Catch

            End Try
            i += 1
        Next
        ' Adding buttons raises no VisibleChanged event, so the handler is called directly to
        ' apply the visible or hidden layout to the newly filled bar.
        tbPensWorkspaces_VisibleChanged(tbPens, EventArgs.Empty)
    End Sub

    ' Mono does not size a toolbar to buttons added after its layout, and its row gives a hidden one its preferred width. A hidden bar is
    ' kept one pixel wide and laid out as a flow, so that its buttons stay off its overflow, from which Mono does not put them back in a row.
    Private Sub tbPensWorkspaces_VisibleChanged(sender As Object, e As EventArgs) Handles tbPens.VisibleChanged, tbWorkspaces.VisibleChanged
        ' sender is an Object, so these members are late bound and only work on a ToolStrip. A
        ' visible bar gets the stacked layout with no size limit (Size.Empty). A hidden bar gets
        ' the flow layout and a one-pixel maximum width at its current height. The width is then
        ' set to the preferred width.
        sender.LayoutStyle = If(sender.Visible, ToolStripLayoutStyle.HorizontalStackWithOverflow, ToolStripLayoutStyle.Flow)
        sender.MaximumSize = If(sender.Visible, Size.Empty, New Size(1, sender.Height))
        sender.Width = sender.PreferredSize.Width
    End Sub

    ''' <summary>
    ''' Sets the current pen's type from the clicked button's Tag, which pPenToolbarFill filled with
    ''' the pen type.
    ''' </summary>
    Private Sub oPensItem_Click(Sender As Object, e As EventArgs)
        Try
            If bDisabledObjectPropertyEvent = False Then
                Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
                If optPropObjectSequence.Checked Then
                    ' This must run before the assignment below: it gives the sequence's first
                    ' point a pen of its own, so the point's .Pen is not Nothing when its Type is
                    ' set.
                    pObjectSetSequencePen()
                    oDt.CurrentItem.Points.GetSequence(oDt.CurrentItemPoint).First.Pen.Type = CInt(Sender.tag)
                Else
                    oDt.CurrentItem.Pen.Type = CInt(Sender.tag)
                End If
                ' The snapshot is taken after the change so that undo records the edited state;
                ' the panel is reloaded and the map repainted only after that.
                oDt.TakeUndoSnapshot()
                oDt = Nothing
                pObjectPropertyLoad()
                pMapInvalidate()
            End If
        Catch

        End Try

    End Sub


    ''' <summary>
    ''' Owner-draws a pen entry: a highlight or window background, a square thumbnail with a 2-pixel
    ''' margin and a dark gray frame, then the name in the rest of the row. For example, bounds 20
    ''' pixels high give a 16 by 16 thumbnail at Left+2, and the text starts at Left+22.
    ''' </summary>
    Private Sub cboPropPenPattern_DrawItem(sender As Object, e As DrawItemEventArgs) Handles cboPropPenPattern.DrawItem
        Try
            Dim oG As Graphics = e.Graphics
            oG.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            oG.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            oG.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            oG.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

            Dim bIsSelected As Boolean = ((e.State And DrawItemState.Selected) = DrawItemState.Selected)

            Dim oRect As RectangleF = e.Bounds
            If bIsSelected = True Then
                oG.FillRectangle(SystemBrushes.Highlight, oRect)
                oG.DrawRectangle(SystemPens.Highlight, oRect.Left, oRect.Top, oRect.Width, oRect.Height)
            Else
                oG.FillRectangle(SystemBrushes.Window, oRect)
                oG.DrawRectangle(SystemPens.Window, oRect.Left, oRect.Top, oRect.Width, oRect.Height)
            End If
            ' DrawItem can arrive with Index -1 when no item applies; Items(-1) then throws and
            ' the Catch skips the drawing.
            Dim oListedPen As cPen = cboPropPenPattern.Items(e.Index)
            Dim oPen As cPen = New cPen(oSurvey)
            oPen.CopyFrom(oListedPen)
            ' The scale of 40 is twice the toolbar's, and the dash spacing below follows it in the
            ' same way as in pPenToolbarFill.
            oPen.DecorationScale = 40
            oPen.Width = oCurrentOptions.GetPenDefaultWidth(oListedPen.Type) * 5

            Select Case oListedPen.DecorationStyle
                Case cPen.DecorationStylesEnum.Dash
                    oPen.DecorationSpacePercentage = oPen.DecorationSpacePercentage * oPen.DecorationScale
            End Select
            Dim oImg As Image = oPen.GetThumbnailImage(oDefaultOptions, cItem.PaintOptionsEnum.None, cItem.SelectionModeEnum.None, e.Bounds.Height - 4, e.Bounds.Height - 4)
            oG.DrawImageUnscaled(oImg, e.Bounds.Left + 2, e.Bounds.Top + 2)
            Dim oFrame As New Pen(Brushes.DarkGray)
            oG.DrawRectangle(oFrame, e.Bounds.Left + 2, e.Bounds.Top + 2, e.Bounds.Height - 4, e.Bounds.Height - 4)
            oFrame.Dispose()
            ' The text box begins just right of the thumbnail square (row height plus 2) and runs
            ' to the right edge. It is centred vertically and cut with an ellipsis when the name
            ' is too long.
            Dim oRectT As New RectangleF(e.Bounds.Left + e.Bounds.Height + 2, e.Bounds.Top, e.Bounds.Right - (e.Bounds.Left + e.Bounds.Height + 2), e.Bounds.Height)
            Dim oFormat As New StringFormat
            oFormat.LineAlignment = StringAlignment.Center
            oFormat.Trimming = StringTrimming.EllipsisCharacter
            If bIsSelected Then
                oG.DrawString(oListedPen.Name, cboPropPenPattern.Font, SystemBrushes.HighlightText, oRectT, oFormat)
            Else
                oG.DrawString(oListedPen.Name, cboPropPenPattern.Font, SystemBrushes.WindowText, oRectT, oFormat)
            End If

            oFormat.Dispose()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' SelectedItem.type is late bound and cast to PenTypeEnum. The edit goes to the sequence pen
    ''' or to the item pen, following the same order as oPensItem_Click.
    ''' </summary>
    Private Sub cboPropPenPattern_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPropPenPattern.SelectedIndexChanged
        Try
            If bDisabledObjectPropertyEvent = False Then
                Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
                If optPropObjectSequence.Checked Then
                    pObjectSetSequencePen()
                    oDt.CurrentItem.Points.GetSequence(oDt.CurrentItemPoint).First.Pen.Type = CType(cboPropPenPattern.SelectedItem.type, cPen.PenTypeEnum)
                Else
                    oDt.CurrentItem.Pen.Type = CType(cboPropPenPattern.SelectedItem.type, cPen.PenTypeEnum)
                End If
                oDt.TakeUndoSnapshot()
                oDt = Nothing
                pObjectPropertyLoad()
                pMapInvalidate()
            End If
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Gives the first point of the sequence that holds the current point its own pen, copied from
    ''' the item's pen, but only when it has none yet; a pen it already has is kept. It takes its
    ''' own undo snapshot, so one sequence edit records two snapshots: one before the property
    ''' change and one after it.
    ''' </summary>
    Private Sub pObjectSetSequencePen()
        Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
        With oDt.CurrentItem.Points.GetSequence(oDt.CurrentItemPoint).First
            If .Pen Is Nothing Then
                .Pen = New cPen(oSurvey)
                .Pen.CopyFrom(pGetCurrentDesignTools.CurrentItem.Pen)
            End If
        End With
        oDt.TakeUndoSnapshot()
        oDt = Nothing
    End Sub

    ''' <summary>
    ''' Style is set from SelectedIndex, so the combo's entries must be listed in the same order as
    ''' the values of the Style property. This handler has no Try, so an error here is not caught.
    ''' </summary>
    Private Sub cboPropPenStyle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPropPenStyle.SelectedIndexChanged
        If bDisabledObjectPropertyEvent = False Then
            Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
            If optPropObjectSequence.Checked Then
                pObjectSetSequencePen()
                oDt.CurrentItem.Points.GetSequence(oDt.CurrentItemPoint).First.Pen.Style = cboPropPenStyle.SelectedIndex
            Else
                oDt.CurrentItem.Pen.Style = cboPropPenStyle.SelectedIndex
            End If
            oDt.TakeUndoSnapshot()
            oDt = Nothing
            pObjectPropertyLoad()
            pMapInvalidate()
        End If
    End Sub

    ''' <summary>
    ''' DecorationStyle takes the combo index directly, so the list order must match the decoration
    ''' style values.
    ''' </summary>
    Private Sub cboPropPenDecoration_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPropPenDecoration.SelectedIndexChanged
        Try
            If bDisabledObjectPropertyEvent = False Then
                Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
                If optPropObjectSequence.Checked Then
                    pObjectSetSequencePen()
                    oDt.CurrentItem.Points.GetSequence(oDt.CurrentItemPoint).First.Pen.DecorationStyle = cboPropPenDecoration.SelectedIndex
                Else
                    oDt.CurrentItem.Pen.DecorationStyle = cboPropPenDecoration.SelectedIndex
                End If
                oDt.TakeUndoSnapshot()
                oDt = Nothing
                pObjectPropertyLoad()
                pMapInvalidate()
            End If
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' DecorationAlignment also takes the raw index, so the combo order must match the alignment
    ''' values.
    ''' </summary>
    Private Sub cboPropPenDecorationAlignment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPropPenDecorationAlignment.SelectedIndexChanged
        Try
            If bDisabledObjectPropertyEvent = False Then
                Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
                If optPropObjectSequence.Checked Then
                    pObjectSetSequencePen()
                    oDt.CurrentItem.Points.GetSequence(oDt.CurrentItemPoint).First.Pen.DecorationAlignment = cboPropPenDecorationAlignment.SelectedIndex
                Else
                    oDt.CurrentItem.Pen.DecorationAlignment = cboPropPenDecorationAlignment.SelectedIndex
                End If
                oDt.TakeUndoSnapshot()
                oDt = Nothing
                pObjectPropertyLoad()
                pMapInvalidate()
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' The numeric box gives a Decimal, which is converted to Single for the pen width. The event
    ''' guard sits outside the Try, unlike in the pen combo handlers.
    ''' </summary>
    Private Sub txtPropPenWidth_ValueChanged(sender As Object, e As EventArgs) Handles txtPropPenWidth.ValueChanged
        If bDisabledObjectPropertyEvent = False Then
            Try
                Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
                If optPropObjectSequence.Checked Then
                    pObjectSetSequencePen()
                    oDt.CurrentItem.Points.GetSequence(oDt.CurrentItemPoint).First.Pen.Width = Convert.ToSingle(txtPropPenWidth.Value)
                Else
                    oDt.CurrentItem.Pen.Width = Convert.ToSingle(txtPropPenWidth.Value)
                End If
                oDt.TakeUndoSnapshot()
                oDt = Nothing
                pObjectPropertyLoad()
                pMapInvalidate()
            Catch

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Sets the decoration spacing without the scale factor that the thumbnails apply; the value is
    ''' used as entered.
    ''' </summary>
    Private Sub txtPropPenDecorationSpacePercentage_ValueChanged(sender As Object, e As EventArgs) Handles txtPropPenDecorationSpacePercentage.ValueChanged
        If bDisabledObjectPropertyEvent = False Then
            Try
                Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
                If optPropObjectSequence.Checked Then
                    pObjectSetSequencePen()
                    oDt.CurrentItem.Points.GetSequence(oDt.CurrentItemPoint).First.Pen.DecorationSpacePercentage = CType(txtPropPenDecorationSpacePercentage.Value, Single)
                Else
                    oDt.CurrentItem.Pen.DecorationSpacePercentage = CType(txtPropPenDecorationSpacePercentage.Value, Single)
                End If
                oDt.TakeUndoSnapshot()
                oDt = Nothing
                pObjectPropertyLoad()
                pMapInvalidate()
            Catch

            End Try
        End If
    End Sub
    ''' <summary>
    ''' The dialog opens with the colour shown in picPropPenColor. On OK, that picture box becomes
    ''' both the display and the value written to the pen. There is no bDisabledObjectPropertyEvent
    ''' check here, because this runs only on a button click.
    ''' </summary>
    Private Sub cmdPropPenColorBrowse_Click(sender As Object, e As EventArgs) Handles cmdPropPenColorBrowse.Click
        Using oDlg As New ColorDialog
            With oDlg
                .FullOpen = True
                .AnyColor = True
                .Color = picPropPenColor.BackColor
                If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    picPropPenColor.BackColor = .Color
                    Try
                        Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
                        If optPropObjectSequence.Checked Then
                            pObjectSetSequencePen()
                            oDt.CurrentItem.Points.GetSequence(oDt.CurrentItemPoint).First.Pen.Color = picPropPenColor.BackColor
                        Else
                            oDt.CurrentItem.Pen.Color = picPropPenColor.BackColor
                        End If
                        oDt.TakeUndoSnapshot()
                        oDt = Nothing
                        pObjectPropertyLoad()
                        pMapInvalidate()

                    Catch

                    End Try
                End If
            End With
        End Using
    End Sub
    ''' <summary>
    ''' Brush edits always go to the item itself: there is no sequence branch, unlike the pen
    ''' handlers.
    ''' </summary>
    Private Sub cmdPropbrushColorBrowse_Click(sender As Object, e As EventArgs) Handles cmdPropBrushColor.Click
        Using oDlg As New ColorDialog
            With oDlg
                .FullOpen = True
                .AnyColor = True
                .Color = picPropBrushColor.BackColor
                If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    picPropBrushColor.BackColor = .Color
                    Try
                        Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
                        oDt.CurrentItem.Brush.Color = picPropBrushColor.BackColor
                        oDt.TakeUndoSnapshot()
                        pObjectPropertyLoad()
                        pMapInvalidate()
                    Catch

                    End Try
                End If
            End With
        End Using
    End Sub
    ''' <summary>
    ''' SelectedItem.type is late bound and cast to BrushTypeEnum before it is stored.
    ''' </summary>
    Private Sub cboPropBrushPattern_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPropBrushPattern.SelectedIndexChanged
        If bDisabledObjectPropertyEvent = False Then
            Try
                Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
                oDt.CurrentItem.Brush.Type = CType(cboPropBrushPattern.SelectedItem.type, cBrush.BrushTypeEnum)
                oDt.TakeUndoSnapshot()
                pObjectPropertyLoad()
                pMapInvalidate()
            Catch

            End Try
        End If
    End Sub
    ''' <summary>
    ''' HatchType takes the combo index directly, so the combo order must match the hatch values.
    ''' </summary>
    Private Sub cboPropBrushHatch_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPropBrushHatch.SelectedIndexChanged
        If bDisabledObjectPropertyEvent = False Then
            Try
                Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
                oDt.CurrentItem.Brush.HatchType = cboPropBrushHatch.SelectedIndex
                oDt.TakeUndoSnapshot()
                pObjectPropertyLoad()
                pMapInvalidate()
            Catch

            End Try
        End If
    End Sub
    ''' <summary>
    ''' ClipartAngleMode also takes the raw index, so the list order must follow the values of that
    ''' property.
    ''' </summary>
    Private Sub cboPropBrushClipartAngleMode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPropBrushClipartAngleMode.SelectedIndexChanged
        If bDisabledObjectPropertyEvent = False Then
            Try
                Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
                oDt.CurrentItem.Brush.ClipartAngleMode = cboPropBrushClipartAngleMode.SelectedIndex
                oDt.TakeUndoSnapshot()
                pObjectPropertyLoad()
                pMapInvalidate()
            Catch

            End Try
        End If
    End Sub
    ''' <summary>
    ''' The Decimal from the numeric box is narrowed to Single for the clipart angle.
    ''' </summary>
    Private Sub txtPropBrushClipartAngle_ValueChanged(sender As Object, e As EventArgs) Handles txtPropBrushClipartAngle.ValueChanged
        If bDisabledObjectPropertyEvent = False Then
            Try
                Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
                oDt.CurrentItem.Brush.ClipartAngle = CType(txtPropBrushClipartAngle.Value, Single)
                oDt.TakeUndoSnapshot()
                pObjectPropertyLoad()
                pMapInvalidate()
            Catch

            End Try
        End If
    End Sub
    ''' <summary>
    ''' The clipart density is taken from the numeric box and converted to Single in the same way.
    ''' </summary>
    Private Sub txtPropBrushClipartDensity_ValueChanged(sender As Object, e As EventArgs) Handles txtPropBrushClipartDensity.ValueChanged
        If bDisabledObjectPropertyEvent = False Then
            Try
                Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
                oDt.CurrentItem.Brush.ClipartDensity = CType(txtPropBrushClipartDensity.Value, Single)
                oDt.TakeUndoSnapshot()
                pObjectPropertyLoad()
                pMapInvalidate()
            Catch

            End Try
        End If
    End Sub
    ''' <summary>
    ''' The clipart zoom factor is converted from Decimal to Single before it is assigned.
    ''' </summary>
    Private Sub txtPropBrushClipartZoomFactor_ValueChanged(sender As Object, e As EventArgs) Handles txtPropBrushClipartZoomFactor.ValueChanged
        If bDisabledObjectPropertyEvent = False Then
            Try
                Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
                oDt.CurrentItem.Brush.ClipartZoomFactor = CType(txtPropBrushClipartZoomFactor.Value, Single)
                oDt.TakeUndoSnapshot()
                pObjectPropertyLoad()
                pMapInvalidate()
            Catch

            End Try
        End If
    End Sub
    ''' <summary>
    ''' The picked image becomes the brush's clipart, and the brush scatters it.
    ''' </summary>
    Private Sub cmdPropBrushBrowseClipart_Click(sender As Object, e As EventArgs) Handles cmdPropBrushBrowseClipart.Click
        ' Only PNG, BMP, JPG and GIF files are offered in the dialog.
        Using oDlg As New OpenFileDialog
            oDlg.Filter = "Images (*.PNG;*.BMP;*.JPG;*.GIF)|*.PNG;*.BMP;*.JPG;*.GIF"
            If oDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Try
                    Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
                    ' Image.FromFile keeps the file locked until that image is disposed. Copying
                    ' it into a new Bitmap and disposing the loaded one lets the brush keep the
                    ' picture without holding the file open.
                    Using oImage As Image = Image.FromFile(oDlg.FileName)
                        oDt.CurrentItem.Brush.ClipartImage = New Bitmap(oImage)
                    End Using
                    ' A generic brush (None draws nothing) becomes a custom one that draws the clipart.
                    oDt.CurrentItem.Brush.Type = cBrush.BrushTypeEnum.Custom
                    oDt.CurrentItem.Brush.PatternType = cBrush.PatternTypeEnum.Clipart
                    ' The preview box shows the same bitmap object the brush now holds.
                    picPropBrushClipartImage.Image = oDt.CurrentItem.Brush.ClipartImage
                    oDt.TakeUndoSnapshot()
                    pObjectPropertyLoad()
                    pMapInvalidate()
                Catch ex As Exception
                    ' Unlike the other handlers, a failure here, such as an unreadable image, is
                    ' logged through pLogAdd instead of being dropped.
                    pLogAdd(ex)
                End Try
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Calls Reseed on the brush, records undo and repaints. The panel is not reloaded, because no
    ''' field value changes.
    ''' </summary>
    Private Sub cmdPropBrushReseed_Click(sender As Object, e As EventArgs) Handles cmdPropBrushReseed.Click
        Try
            Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
            oDt.CurrentItem.Brush.Reseed()
            oDt.TakeUndoSnapshot()
            pMapInvalidate()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' The Return key commits the typed width while the height is kept. The text is converted
    ''' implicitly, so non-numeric input throws and is ignored. The bounds fields are refreshed
    ''' before the snapshot is taken.
    ''' </summary>
    Private Sub txtPropWidth_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles txtPropWidth.PreviewKeyDown
        If e.KeyCode = Keys.Return Then
            If bDisabledObjectPropertyEvent = False Then
                Try
                    Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
                    oDt.CurrentItem.ResizeTo(txtPropWidth.Text, oDt.CurrentItem.Size.Height)
                    pPropertyItemBounds()
                    oDt.TakeUndoSnapshot()
                    oDt = Nothing
                    pMapInvalidate()
                Catch

                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' The typed height is applied while the width is kept, in the same order as the width field:
    ''' resize, refresh the bounds, take the snapshot, repaint.
    ''' </summary>
    Private Sub txtPropHeight_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles txtPropHeight.PreviewKeyDown
        If e.KeyCode = Keys.Return Then
            If bDisabledObjectPropertyEvent = False Then
                Try
                    Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
                    oDt.CurrentItem.ResizeTo(oDt.CurrentItem.Size.Width, txtPropHeight.Text)
                    pPropertyItemBounds()
                    oDt.TakeUndoSnapshot()
                    oDt = Nothing
                    pMapInvalidate()
                Catch

                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shifts the whole design so that its left bound equals the typed value. fMove is the typed
    ''' value minus the current left: a left of 12.5 and an input of 10 move every item by -2.5. All
    ''' items are gathered into one collection and moved together. A design with no items changes
    ''' nothing and records no undo.
    ''' </summary>
    Private Sub txtDesignLeft_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles txtDesignLeft.PreviewKeyDown
        If e.KeyCode = Keys.Return Then
            If bDisabledObjectPropertyEvent = False Then
                Try
                    Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
                    Dim oBounds As RectangleF = oCurrentDesign.GetBounds(oCurrentOptions)
                    Dim fMove As Single = txtDesignLeft.Text - oBounds.Left
                    Dim oItems As New cItemItems(oSurvey, oCurrentDesign, pGetCurrentDesignTools().CurrentLayer, cIItem.cItemCategoryEnum.None)
                    oItems.AddRange(oCurrentDesign.GetAllItems)
                    If oItems.Count > 0 Then
                        oItems.MoveBy(fMove, 0)
                        oDt.TakeUndoSnapshot()
                        pObjectPropertyLoad()
                        pMapInvalidate()
                    End If
                Catch

                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same as the left field but moves along Y by the typed value minus the bound's top. Unlike
    ''' txtPropTop, the typed value is not negated here.
    ''' </summary>
    Private Sub txtDesignTop_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles txtDesignTop.PreviewKeyDown
        If e.KeyCode = Keys.Return Then
            If bDisabledObjectPropertyEvent = False Then
                Try
                    Dim oBounds As RectangleF = oCurrentDesign.GetBounds(oCurrentOptions)
                    Dim fMove As Single = txtDesignTop.Text - oBounds.Top
                    Dim oItems As New cItemItems(oSurvey, oCurrentDesign, pGetCurrentDesignTools().CurrentLayer, cIItem.cItemCategoryEnum.None)
                    oItems.AddRange(oCurrentDesign.GetAllItems)
                    If oItems.Count > 0 Then
                        oItems.MoveBy(0, fMove)
                        pGetCurrentDesignTools().TakeUndoSnapshot()
                        pObjectPropertyLoad()
                        pMapInvalidate()
                    End If
                Catch

                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' When a point is being edited and one is selected, only that point moves to the typed X;
    ''' otherwise the whole item moves, keeping its Y. The matching bounds fields are refreshed in
    ''' each case.
    ''' </summary>
    Private Sub txtPropLeft_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles txtPropLeft.PreviewKeyDown
        If e.KeyCode = Keys.Return Then
            If bDisabledObjectPropertyEvent = False Then
                Try
                    Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
                    If oDt.IsInPointEdit AndAlso oDt.CurrentItemPoint IsNot Nothing Then
                        oDt.CurrentItemPoint.MoveTo(txtPropLeft.Text, oDt.CurrentItemPoint.Y)
                        pPropertyItemPointBounds()
                    Else
                        oDt.CurrentItem.MoveTo(txtPropLeft.Text, oDt.CurrentItem.Location.Y)
                        pPropertyItemBounds()
                    End If
                    oDt.TakeUndoSnapshot()
                    oDt = Nothing
                    pMapInvalidate()
                Catch

                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' The Top field shows Y negated, so the typed value is multiplied by -1 before moving: typing
    ''' 5 puts the point or item at Y = -5.
    ''' </summary>
    Private Sub txtPropTop_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles txtPropTop.PreviewKeyDown
        If e.KeyCode = Keys.Return Then
            If bDisabledObjectPropertyEvent = False Then
                Try
                    Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
                    If oDt.IsInPointEdit AndAlso oDt.CurrentItemPoint IsNot Nothing Then
                        oDt.CurrentItemPoint.MoveTo(oDt.CurrentItemPoint.X, -1 * txtPropTop.Text)
                        pPropertyItemPointBounds()
                    Else
                        oDt.CurrentItem.MoveTo(oDt.CurrentItem.Location.X, -1 * txtPropTop.Text)
                        pPropertyItemBounds()
                    End If
                    oDt.TakeUndoSnapshot()
                    oDt = Nothing
                    pMapInvalidate()
                Catch

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' The nudge buttons move by 1 with Shift held, otherwise by 0.01. Top lowers Y, and the field
    ''' shows -Y, so Y = -3 becomes -3.01 and the field reads 3.01. These buttons have no event
    ''' guard and no Try.
    ''' </summary>
    Private Sub cmdPropMoveTop_Click(sender As Object, e As EventArgs) Handles cmdPropMoveTop.Click
        Dim fMove As Single
        If My.Computer.Keyboard.ShiftKeyDown = True Then
            fMove = 1
        Else
            fMove = 0.01
        End If
        Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
        If oDt.IsInPointEdit AndAlso oDt.CurrentItemPoint IsNot Nothing Then
            oDt.CurrentItemPoint.MoveBy(0, -fMove)
            txtPropTop.Text = -oDt.CurrentItemPoint.Y
        Else
            oDt.CurrentItem.MoveBy(0, -fMove)
            txtPropTop.Text = -oDt.CurrentItem.Location.Y
        End If
        oDt.TakeUndoSnapshot()
        oDt = Nothing
        pMapInvalidate()
    End Sub
    ''' <summary>
    ''' Bottom raises Y by the step, so the negated field value drops: Y = -3 becomes -2.99 and the
    ''' field shows 2.99.
    ''' </summary>
    Private Sub cmdPropMoveBottom_Click(sender As Object, e As EventArgs) Handles cmdPropMoveBottom.Click
        Dim fMove As Single
        If My.Computer.Keyboard.ShiftKeyDown = True Then
            fMove = 1
        Else
            fMove = 0.01
        End If
        Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
        If oDt.IsInPointEdit AndAlso oDt.CurrentItemPoint IsNot Nothing Then
            oDt.CurrentItemPoint.MoveBy(0, fMove)
            txtPropTop.Text = -oDt.CurrentItemPoint.Y
        Else
            oDt.CurrentItem.MoveBy(0, fMove)
            txtPropTop.Text = -oDt.CurrentItem.Location.Y
        End If
        oDt.TakeUndoSnapshot()
        oDt = Nothing
        pMapInvalidate()
    End Sub

    ''' <summary>
    ''' Left lowers X by the step. X is shown unchanged in txtPropLeft, unlike the negated Y.
    ''' </summary>
    Private Sub cmdPropMoveleft_Click(sender As Object, e As EventArgs) Handles cmdPropMoveLeft.Click
        Dim fMove As Single
        If My.Computer.Keyboard.ShiftKeyDown = True Then
            fMove = 1
        Else
            fMove = 0.01
        End If
        Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
        If oDt.IsInPointEdit AndAlso oDt.CurrentItemPoint IsNot Nothing Then
            oDt.CurrentItemPoint.MoveBy(-fMove, 0)
            txtPropLeft.Text = oDt.CurrentItemPoint.X
        Else
            oDt.CurrentItem.MoveBy(-fMove, 0)
            txtPropLeft.Text = oDt.CurrentItem.Location.X
        End If
        oDt.TakeUndoSnapshot()
        oDt = Nothing
        pMapInvalidate()
    End Sub

    ''' <summary>
    ''' Right raises X by the step and writes the new X straight back to the Left field.
    ''' </summary>
    Private Sub cmdPropMoveright_Click(sender As Object, e As EventArgs) Handles cmdPropMoveRight.Click
        Dim fMove As Single
        If My.Computer.Keyboard.ShiftKeyDown = True Then
            fMove = 1
        Else
            fMove = 0.01
        End If
        Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
        If oDt.IsInPointEdit AndAlso oDt.CurrentItemPoint IsNot Nothing Then
            oDt.CurrentItemPoint.MoveBy(fMove, 0)
            txtPropLeft.Text = oDt.CurrentItemPoint.X
        Else
            oDt.CurrentItem.MoveBy(fMove, 0)
            txtPropLeft.Text = oDt.CurrentItem.Location.X
        End If
        oDt.TakeUndoSnapshot()
        oDt = Nothing
        pMapInvalidate()
    End Sub

    ''' <summary>
    ''' The four stacking handlers reorder the current item only within the current layer's item
    ''' list, then record undo and repaint. Each one serves both a panel button and a context menu
    ''' entry.
    ''' </summary>
    Private Sub cmdPropSendToBottom_Click(sender As Object, e As EventArgs) Handles cmdPropSendToBottom.Click, mnuDesignItemSendToBottom.Click
        Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
        oDt.CurrentLayer.Items.SendToBottom(oDt.CurrentItem)
        oDt.TakeUndoSnapshot()
        oDt = Nothing
        pMapInvalidate()
    End Sub
    ''' <summary>
    ''' Moves the item one place down in its layer's order, using SendBehind.
    ''' </summary>
    Private Sub cmdPropSendBehind_Click(sender As Object, e As EventArgs) Handles cmdPropSendBehind.Click, mnuDesignItemSendBehind.Click
        Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
        oDt.CurrentLayer.Items.SendBehind(oDt.CurrentItem)
        oDt.TakeUndoSnapshot()
        oDt = Nothing
        pMapInvalidate()
    End Sub
    ''' <summary>
    ''' Moves the item one place up in its layer's order, using BringAhead.
    ''' </summary>
    Private Sub cmdPropBringAhead_Click(sender As Object, e As EventArgs) Handles cmdPropBringAhead.Click, mnuDesignItemBringAhead.Click
        Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
        oDt.CurrentLayer.Items.BringAhead(oDt.CurrentItem)
        oDt.TakeUndoSnapshot()
        oDt = Nothing
        pMapInvalidate()
    End Sub
    ''' <summary>
    ''' Puts the item last in its layer's order, using BringToTop.
    ''' </summary>
    Private Sub cmdPropBringOnTop_Click(sender As Object, e As EventArgs) Handles cmdPropBringOnTop.Click, mnuDesignItemBringOnTop.Click
        Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
        oDt.CurrentLayer.Items.BringToTop(oDt.CurrentItem)
        oDt.TakeUndoSnapshot()
        oDt = Nothing
        pMapInvalidate()
    End Sub

End Class
End Namespace
