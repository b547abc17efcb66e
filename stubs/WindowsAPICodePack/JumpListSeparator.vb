' Stands in for the Windows API Code Pack's Microsoft.WindowsAPICodePack.Taskbar.JumpListSeparator
' (the Code Pack is not served, and the Windows taskbar is a host that isn't here): a line between tasks.
Namespace Microsoft.WindowsAPICodePack.Taskbar

  Public Class JumpListSeparator
    Inherits JumpListTask
  End Class

End Namespace
