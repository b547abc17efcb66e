Namespace cSurveyPC.cSurvey.Data
    ''' <summary>
    ''' A user-defined data field: its name and type.
    ''' </summary>
    Public Class cDataField
        ''' <summary>
        ''' Set only by the constructor. cDataFields.Add looks fields up by this name, so it acts as
        ''' the field's key.
        ''' </summary>
        Private sName As String
        ''' <summary>
        ''' Stored by cDataFields as the enum's integer value and read back with CInt.
        ''' </summary>
        Private iType As cDataFields.TypeEnum

        Public Sub New(Name As String, Type As cDataFields.TypeEnum)
            sName = Name
            iType = Type
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return sName
            End Get
        End Property

        Public ReadOnly Property Type As cDataFields.TypeEnum
            Get
                Return iType
            End Get
        End Property
    End Class
End Namespace
