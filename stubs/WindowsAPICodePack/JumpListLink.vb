' Stands in for the Windows API Code Pack's Microsoft.WindowsAPICodePack.Taskbar.JumpListLink
' (the Code Pack is not served, and the Windows taskbar is a host that isn't here): a task that starts Path.
Namespace Microsoft.WindowsAPICodePack.Taskbar

  Public Class JumpListLink
    Inherits JumpListTask

    Public Sub New(Path As String, Title As String)
      If String.IsNullOrEmpty(Path) Then Throw New ArgumentNullException(NameOf(Path), "JumpListLink's path can not be null or empty.")
      If String.IsNullOrEmpty(Title) Then Throw New ArgumentNullException(NameOf(Title), "JumpListLink's title can not be null or empty.")
      Me.Path = Path
      Me.Title = Title
    End Sub

    Public Property Path As String
    Public Property Title As String
    Public Property Arguments As String
    Public Property WorkingDirectory As String

  End Class

End Namespace
