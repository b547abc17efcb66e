Namespace cSurveyPC.cSurvey
    ''' <summary>
    ''' A template in the templates folder: a survey file saved with SaveForTemplate.
    ''' </summary>
    Public Class cTemplateEntry
        Private sFilename As String

        Public Sub New(Filename As String)
            sFilename = Filename
        End Sub

        Public ReadOnly Property Filename As String
            Get
                Return sFilename
            End Get
        End Property

        ' The file name without folder and extension, as frmTemplates lists it.
        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileNameWithoutExtension(sFilename)
            End Get
        End Property
    End Class
End Namespace
