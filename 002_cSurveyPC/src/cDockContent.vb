Imports WeifenLuo.WinFormsUI.Docking

Namespace cSurveyPC
    ''' <summary>
    ''' A dock window of the main form holding one control (the data grids, the designer, the layers, ...).
    ''' Its persist string is its Name, so a saved layout maps back to it.
    ''' </summary>
    Public Class cDockContent
        Inherits DockContent

        Public Sub New(Name As String, Text As String, Optional Content As Control = Nothing)
            MyBase.New()
            Me.Name = Name
            Me.Text = Text
            ' Closing hides it: the main form shows it again.
            HideOnClose = True
            If Content IsNot Nothing Then
                Content.Dock = DockStyle.Fill
                Controls.Add(Content)
            End If
        End Sub

        ' Shown and hidden in the panel (Visible of the form alone would not); one the panel has not
        ' placed yet goes to the bottom.
        Public Shadows Property Visible As Boolean
            Get
                Return DockPanel IsNot Nothing AndAlso DockState <> DockState.Unknown AndAlso Not IsHidden
            End Get
            Set(value As Boolean)
                If Not value Then
                    Hide()
                ElseIf DockState = DockState.Unknown Then
                    Show(DockPanel, DockState.DockBottom)
                Else
                    Show()
                End If
            End Set
        End Property

        Protected Overrides Function GetPersistString() As String
            Return Name
        End Function
    End Class
End Namespace
