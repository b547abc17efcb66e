Namespace My
    Partial Friend Class MyApplication
        ''' <summary>
        ''' Stays Nothing until SetCurrent is first called. SetCurrent sets the survey and the file
        ''' name in the same call.
        ''' </summary>
        Private oCurrentSurvey As cSurveyPC.cSurvey.cSurvey
        ''' <summary>
        ''' Starts as an empty string rather than Nothing, so callers can compare it with "" before
        ''' any file is set.
        ''' </summary>
        Private sCurrentFilename As String = ""

        ' The survey the main window shows and the file it is tied to.
        Public Sub SetCurrent(Survey As cSurveyPC.cSurvey.cSurvey, Filename As String)
            oCurrentSurvey = Survey
            sCurrentFilename = Filename
        End Sub

        Public ReadOnly Property CurrentSurvey As cSurveyPC.cSurvey.cSurvey
            Get
                Return oCurrentSurvey
            End Get
        End Property

        Public ReadOnly Property CurrentFilename As String
            Get
                Return sCurrentFilename
            End Get
        End Property
    End Class
End Namespace
