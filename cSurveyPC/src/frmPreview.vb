Imports System.Drawing.Printing

Namespace cSurveyPC
    ''' <summary>
    ''' Print preview of a design, fitted to the page, and its printing through the system's printers.
    ''' </summary>
    Public Class frmPreview
        Inherits cForm

        ''' <summary>
        ''' The design and its options are kept so that every PrintPage, for the preview and for the
        ''' printer alike, paints the design as it is then.
        ''' </summary>
        Private oDesign As cSurvey.Design.cDesign
        Private oOptions As cSurvey.Design.cOptions
        ''' <summary>
        ''' One PrintDocument serves both the preview control and the print dialog, so printing lays
        ''' out the page as the preview does.
        ''' </summary>
        Friend WithEvents oDocument As New PrintDocument
        Friend WithEvents btnPrint As New ToolStripButton("Print...")

        Public Sub New(Survey As cSurvey.cSurvey, Design As cSurvey.Design.cDesign, Options As cSurvey.Design.cOptions)
            oDesign = Design
            oOptions = Options
            ' The document name is what the print queue shows for the job.
            oDocument.DocumentName = Survey.Name
            Dim tbPreview As New ToolStrip
            tbPreview.Items.Add(btnPrint)
            ' The Fill control comes first in the collection, so the toolbar added after it is
            ' docked first and the preview takes the remaining space.
            Controls.AddRange({New PrintPreviewControl With {.Dock = DockStyle.Fill, .Document = oDocument}, tbPreview})
            ClientSize = New Size(700, 600)
            Text = "Print preview"
        End Sub

        ' The design's bounds, scaled to fit the page's margins and centred.
        Private Sub oDocument_PrintPage(sender As Object, e As PrintPageEventArgs) Handles oDocument.PrintPage
            Dim oBounds As RectangleF = oDesign.GetBounds(oOptions)
            ' An empty design with zero width and height prints a blank page; a design with only
            ' one zero side still prints, since the Max with 0.001 keeps that division finite.
            If oBounds.Width > 0 OrElse oBounds.Height > 0 Then
                ' The smaller ratio wins so both sides fit: margins 650 by 900 and bounds 200 by
                ' 100 give min(3.25, 9) = 3.25.
                Dim sScale As Single = Math.Min(e.MarginBounds.Width / Math.Max(oBounds.Width, 0.001F), e.MarginBounds.Height / Math.Max(oBounds.Height, 0.001F))
                ' Each transform call is prepended, so a design point is first shifted by the
                ' bounds' top-left, then scaled, then moved here: with the numbers above the
                ' height used is 325, leaving (900 - 325) / 2 = 287.5 above and below.
                e.Graphics.TranslateTransform(e.MarginBounds.Left + (e.MarginBounds.Width - oBounds.Width * sScale) / 2, e.MarginBounds.Top + (e.MarginBounds.Height - oBounds.Height * sScale) / 2)
                e.Graphics.ScaleTransform(sScale, sScale)
                e.Graphics.TranslateTransform(-oBounds.Left, -oBounds.Top)
                e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                ' HasMorePages is left false, so the whole design goes on a single page.
                oDesign.Paint(e.Graphics, oOptions)
            End If
        End Sub

        Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
            ' Setting Document makes the printer and page choices from the dialog go to the same
            ' document the preview uses.
            Using oDialog As New PrintDialog With {.Document = oDocument, .UseEXDialog = True}
                If oDialog.ShowDialog(Me) = DialogResult.OK Then
                    ' The preview leaves its own controller on the document.
                    oDocument.PrintController = New StandardPrintController
                    ' Print runs PrintPage again, with the same fit-to-page layout, for the chosen
                    ' printer.
                    oDocument.Print()
                End If
            End Using
        End Sub
    End Class
End Namespace
