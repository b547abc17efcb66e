' Stands in for ObjectListView's BrightIdeasSoftware.OLVListItem (the ObjectListView package is not served):
' a plain ListViewItem that remembers the object it shows.
Namespace BrightIdeasSoftware

  Public Class OLVListItem
    Inherits System.Windows.Forms.ListViewItem

    Public Sub New(RowObject As Object)
      MyBase.New()
      Me.RowObject = RowObject
    End Sub

    Public Property RowObject As Object

  End Class

End Namespace
