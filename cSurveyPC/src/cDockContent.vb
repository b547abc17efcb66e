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

        ' The main form's Edit keys act on the grid and the map: in a text box or a combo box they edit its text.
        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
            Dim oControl As Control = FromHandle(msg.HWnd)
            If (TypeOf oControl Is TextBoxBase OrElse TypeOf oControl Is ComboBox) AndAlso {Keys.Control Or Keys.X, Keys.Control Or Keys.C, Keys.Control Or Keys.V, Keys.Control Or Keys.A, Keys.Delete}.Contains(keyData) Then Return False
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function
    End Class
End Namespace
