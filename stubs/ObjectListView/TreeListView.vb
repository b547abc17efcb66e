' Stands in for ObjectListView's BrightIdeasSoftware.TreeListView (the ObjectListView package is not served):
' a plain WinForms TreeView whose nodes carry their objects in Tag, with only the members the program calls.
Namespace BrightIdeasSoftware

  Public Class TreeListView
    Inherits System.Windows.Forms.TreeView

    Public Sub New()
      MyBase.New()
      HideSelection = False
    End Sub

    ''' <summary>Removes the node whose Tag is RowObject (with its child nodes); nothing happens when no node holds it.</summary>
    Public Sub RemoveObject(RowObject As Object)
      Dim oNode As System.Windows.Forms.TreeNode = pNodeFind(Nodes, RowObject)
      If oNode IsNot Nothing Then oNode.Remove()
    End Sub

    ''' <summary>The Tag of the selected node; setting it selects the node whose Tag is the value, or clears the
    ''' selection when no node holds it.</summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property SelectedObject As Object
      Get
        If SelectedNode Is Nothing Then Return Nothing
        Return SelectedNode.Tag
      End Get
      Set(value As Object)
        SelectedNode = pNodeFind(Nodes, value)
      End Set
    End Property

    Private Function pNodeFind(Nodes As System.Windows.Forms.TreeNodeCollection, RowObject As Object) As System.Windows.Forms.TreeNode
      If RowObject Is Nothing Then Return Nothing
      For Each oNode As System.Windows.Forms.TreeNode In Nodes
        If Object.Equals(oNode.Tag, RowObject) Then Return oNode
        Dim oChild As System.Windows.Forms.TreeNode = pNodeFind(oNode.Nodes, RowObject)
        If oChild IsNot Nothing Then Return oChild
      Next
      Return Nothing
    End Function

  End Class

End Namespace
