Namespace cSurveyPC
    ''' <summary>
    ''' Options of a PocketTopo text import: what to import, the cave name and the station prefix.
    ''' </summary>
    Public Class frmImportPocketTopo
        Inherits cForm

        Public Sub New()
            InitializeComponent()
        End Sub
    End Class
End Namespace
