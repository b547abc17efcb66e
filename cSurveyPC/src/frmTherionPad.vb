Namespace cSurveyPC
    ''' <summary>
    ''' Export through Therion: each button asks the main window to run an export and shows its outcome.
    ''' </summary>
    Public Class frmTherionPad
        Inherits cForm

        ''' <summary>
        ''' Handlers fill Filename, Error and Output after the export; Cancel stops the pad from
        ''' showing any outcome.
        ''' </summary>
        Public Class cOnTherionPadEventArgs
            Inherits EventArgs

            Public Property Filename As String
            Public Property [Error] As Boolean
            Public Property Output As String
            Public Property Cancel As Boolean
        End Class

        Public Event OnExport3D(Sender As frmTherionPad, Args As cOnTherionPadEventArgs)
        Public Event OnExportPlan(Sender As frmTherionPad, Args As cOnTherionPadEventArgs)
        Public Event OnExportProfile(Sender As frmTherionPad, Args As cOnTherionPadEventArgs)

        Public Sub New()
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' One handler serves the three buttons and picks the event from the sender.
        ''' </summary>
        Private Sub cmdExport_Click(sender As Object, e As EventArgs) Handles cmdExport3D.Click, cmdExportPlan.Click, cmdExportProfile.Click
            ' A fresh instance per click, so nothing from an earlier export carries over.
            Dim oArgs As New cOnTherionPadEventArgs
            If sender Is cmdExport3D Then
                RaiseEvent OnExport3D(Me, oArgs)
            ElseIf sender Is cmdExportPlan Then
                RaiseEvent OnExportPlan(Me, oArgs)
            Else
                RaiseEvent OnExportProfile(Me, oArgs)
            End If
            ' On Cancel the previous output stays; otherwise, with Error set and Filename
            ' "cave.th", the box reads "Export failed: cave.th", then a line break and the tool's
            ' output.
            If Not oArgs.Cancel Then
                txtOutput.Text = If(oArgs.Error, "Export failed: ", "Exported: ") & oArgs.Filename & vbCrLf & oArgs.Output
            End If
        End Sub
    End Class
End Namespace
