' Stands in for the Windows API Code Pack's Microsoft.WindowsAPICodePack.Taskbar.JumpListKnownCategoryType
' (the Code Pack is not served, and the Windows taskbar is a host that isn't here).
Namespace Microsoft.WindowsAPICodePack.Taskbar

  Public Enum JumpListKnownCategoryType
    Neither = 0
    Recent = 1
    Frequent = 2
  End Enum

End Namespace
