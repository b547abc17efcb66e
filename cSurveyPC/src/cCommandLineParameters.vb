Namespace cSurveyPC
    Public Class cCommandLineParameters
        ''' <summary>
        ''' Keeps the pairs in argument order. A repeated key is stored again rather than merged.
        ''' </summary>
        Private oItems As New List(Of KeyValuePair(Of String, String))

        ' A bare argument is a key with an empty value; "name=value" and "-name value" give key and value.
        Public Sub New(Args() As String)
            ' A "-name" argument always takes the next argument as its value, even one that starts
            ' with '-'. For example, {"-a", "-b"} gives a = "-b". A trailing "-name" gets an empty
            ' value.
            Dim i As Integer = 0
            While i < Args.Length
                Dim sArg As String = Args(i)
                If sArg.StartsWith("-") Then
                    Dim sValue As String = ""
                    If i + 1 < Args.Length Then
                        i += 1
                        sValue = Args(i)
                    End If
                    oItems.Add(New KeyValuePair(Of String, String)(sArg.Substring(1), sValue))
                ElseIf sArg.Contains("=") Then
                    ' Splits at the first '=' only, so "a=b=c" gives key "a" and value "b=c". "=x"
                    ' gives an empty key.
                    Dim iPos As Integer = sArg.IndexOf("="c)
                    oItems.Add(New KeyValuePair(Of String, String)(sArg.Substring(0, iPos), sArg.Substring(iPos + 1)))
                Else
                    oItems.Add(New KeyValuePair(Of String, String)(sArg, ""))
                End If
                i += 1
            End While
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return oItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Integer) As KeyValuePair(Of String, String)
            Get
                Return oItems(Index)
            End Get
        End Property

        ''' <summary>
        ''' The match ignores case and stops at the first hit, so for a repeated key the earliest
        ''' occurrence wins.
        ''' </summary>
        Public Function GetValue(Name As String, DefaultValue As String) As String
            For Each oItem As KeyValuePair(Of String, String) In oItems
                If String.Equals(oItem.Key, Name, StringComparison.OrdinalIgnoreCase) Then Return oItem.Value
            Next
            Return DefaultValue
        End Function
    End Class
End Namespace
