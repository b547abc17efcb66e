' Stands in for the Windows API Code Pack's Microsoft.WindowsAPICodePack.Taskbar.JumpList (the Code Pack is not
' served, and the Windows taskbar is a host that isn't here): it keeps the tasks it is given; Refresh commits
' them to UserTasks, where the taskbar would have shown them.
Imports System.Collections.ObjectModel

Namespace Microsoft.WindowsAPICodePack.Taskbar

  Public Class JumpList
    Private ReadOnly oTasks As New List(Of JumpListTask)
    Private oUserTasks As New ReadOnlyCollection(Of JumpListTask)(New List(Of JumpListTask))

    Private Sub New()
    End Sub

    Public Shared Function CreateJumpList() As JumpList
      Return New JumpList
    End Function

    Public Property KnownCategoryToDisplay As JumpListKnownCategoryType = JumpListKnownCategoryType.Recent

    ''' <summary>Adds tasks, in order, after those added before; they are shown from the next Refresh.</summary>
    Public Sub AddUserTasks(ParamArray Tasks() As JumpListTask)
      If Tasks Is Nothing Then Return
      For Each oTask As JumpListTask In Tasks
        If oTask IsNot Nothing Then oTasks.Add(oTask)
      Next
    End Sub

    ''' <summary>Commits the tasks added so far to UserTasks.</summary>
    Public Sub Refresh()
      oUserTasks = New ReadOnlyCollection(Of JumpListTask)(oTasks.ToList)
    End Sub

    ''' <summary>The tasks committed by the last Refresh (empty before the first).</summary>
    Public ReadOnly Property UserTasks As ReadOnlyCollection(Of JumpListTask)
      Get
        Return oUserTasks
      End Get
    End Property

  End Class

End Namespace
