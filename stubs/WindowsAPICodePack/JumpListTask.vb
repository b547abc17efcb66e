' Stands in for the Windows API Code Pack's Microsoft.WindowsAPICodePack.Taskbar.JumpListTask
' (the Code Pack is not served, and the Windows taskbar is a host that isn't here): the base of a jump list's tasks.
Namespace Microsoft.WindowsAPICodePack.Taskbar

  Public MustInherit Class JumpListTask
  End Class

End Namespace
