Namespace cSurveyPC
    ''' <summary>
    ''' Find window: asks for the text to look for in the shots or the stations.
    ''' </summary>
    Public Class frmFind
        Inherits cForm

        ''' <summary>
        ''' The values match the item order of cboFindWhere, because cmdOk_Click passes its
        ''' SelectedIndex straight as this enum: index 1 means stations.
        ''' </summary>
        Public Enum FindWhereEnum
            Segments = 0
            TrigPoints = 1
        End Enum

        Public Class cFindEventArg
            Inherits EventArgs

            Public Sub New(Text As String, WholeWord As Boolean, UseJollyChars As Boolean, Where As FindWhereEnum)
                Me.Text = Text
                Me.WholeWord = WholeWord
                Me.UseJollyChars = UseJollyChars
                Me.Where = Where
            End Sub

            Public ReadOnly Property Text As String
            Public ReadOnly Property WholeWord As Boolean
            Public ReadOnly Property UseJollyChars As Boolean
            Public ReadOnly Property Where As FindWhereEnum
            ''' <summary>
            ''' The only settable member, so a handler of OnFind can set it; this form does not read
            ''' it after raising the event.
            ''' </summary>
            Public Property Cancel As Boolean
        End Class

        Public Event OnFind(Sender As Object, e As cFindEventArg)

        Public Sub New()
            InitializeComponent()
        End Sub

        Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
            ' Remembers the text at the top of the list once; Contains compares strings exactly,
            ' so "Pit" and "pit" become two entries.
            If Not cboFind.Items.Contains(cboFind.Text) Then cboFind.Items.Insert(0, cboFind.Text)
            RaiseEvent OnFind(Me, New cFindEventArg(cboFind.Text, chkWholeWord.Checked, chkJollyChars.Checked, cboFindWhere.SelectedIndex))
        End Sub
    End Class
End Namespace
