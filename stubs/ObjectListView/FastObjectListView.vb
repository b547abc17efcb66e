' Stands in for ObjectListView's BrightIdeasSoftware.FastObjectListView (the ObjectListView package is not served):
' a plain WinForms ListView in Details view, one OLVListItem per object, with only the members the program calls.
Imports System.Collections
Imports System.Reflection

Namespace BrightIdeasSoftware

  Public Class FastObjectListView
    Inherits System.Windows.Forms.ListView

    Public Sub New()
      MyBase.New()
      View = System.Windows.Forms.View.Details
      FullRowSelect = True
      HideSelection = False
    End Sub

    ''' <summary>Index of the selected item, -1 unless exactly one item is selected (as ObjectListView).</summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property SelectedIndex As Integer
      Get
        If SelectedIndices.Count = 1 Then
          Return SelectedIndices(0)
        Else
          Return -1
        End If
      End Get
    End Property

    ''' <summary>The item at Index, Nothing when Index is out of range (as ObjectListView).</summary>
    Public Function GetItem(Index As Integer) As OLVListItem
      If Index < 0 OrElse Index >= Items.Count Then Return Nothing
      Return TryCast(Items(Index), OLVListItem)
    End Function

    ''' <summary>The row object of the selected item (Nothing unless exactly one is selected); setting it selects
    ''' the item showing that object, or clears the selection when no item shows it.</summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property SelectedObject As Object
      Get
        Dim iIndex As Integer = SelectedIndex
        If iIndex < 0 Then Return Nothing
        Dim oItem As OLVListItem = GetItem(iIndex)
        If oItem Is Nothing Then Return Nothing
        Return oItem.RowObject
      End Get
      Set(value As Object)
        BeginUpdate()
        Try
          ' Mono's SelectedItems.Clear leaves the items selected while the list has no handle.
          For Each oItem As System.Windows.Forms.ListViewItem In Items
            oItem.Selected = False
          Next
          If value IsNot Nothing Then
            For Each oItem As System.Windows.Forms.ListViewItem In Items
              Dim oOLVItem As OLVListItem = TryCast(oItem, OLVListItem)
              If oOLVItem IsNot Nothing AndAlso Object.Equals(oOLVItem.RowObject, value) Then
                oOLVItem.Selected = True
                oOLVItem.Focused = True
                oOLVItem.EnsureVisible()
                Exit For
              End If
            Next
          End If
        Finally
          EndUpdate()
        End Try
      End Set
    End Property

    ''' <summary>Shows Objects, one row each, replacing the rows shown before.</summary>
    Public Sub SetObjects(Objects As IEnumerable)
      BeginUpdate()
      Try
        Items.Clear()
        If Objects IsNot Nothing Then
          Dim oColumns As List(Of System.Windows.Forms.ColumnHeader) = Columns.Cast(Of System.Windows.Forms.ColumnHeader).OrderBy(Function(oColumn) oColumn.Index).ToList
          Dim oItems As New List(Of System.Windows.Forms.ListViewItem)
          For Each oObject As Object In Objects
            Dim oItem As New OLVListItem(oObject)
            For iColumn As Integer = 0 To oColumns.Count - 1
              Dim sText As String = pAspectText(oObject, TryCast(oColumns(iColumn), OLVColumn))
              If iColumn = 0 Then
                oItem.Text = sText
              Else
                oItem.SubItems.Add(sText)
              End If
            Next
            oItems.Add(oItem)
          Next
          Items.AddRange(oItems.ToArray)
        End If
      Finally
        EndUpdate()
      End Try
    End Sub

    Private Function pAspectText(RowObject As Object, Column As OLVColumn) As String
      If RowObject Is Nothing Then Return ""
      Dim sAspectName As String = If(Column Is Nothing, "", If(Column.AspectName, ""))
      If sAspectName = "" Then Return RowObject.ToString
      Dim oProperty As PropertyInfo = RowObject.GetType.GetProperty(sAspectName, BindingFlags.Public Or BindingFlags.Instance)
      If oProperty Is Nothing OrElse oProperty.GetIndexParameters.Length > 0 Then Return ""
      Dim oValue As Object = oProperty.GetValue(RowObject, Nothing)
      If oValue Is Nothing Then Return ""
      Return oValue.ToString
    End Function

  End Class

End Namespace
