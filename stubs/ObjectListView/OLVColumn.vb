' Stands in for ObjectListView's BrightIdeasSoftware.OLVColumn (the ObjectListView package is not served):
' a plain ColumnHeader that names the property of the row object it shows.
Namespace BrightIdeasSoftware

  Public Class OLVColumn
    Inherits System.Windows.Forms.ColumnHeader

    ''' <summary>Name of the row object's property shown in this column; empty shows the object's ToString.</summary>
    Public Property AspectName As String = ""

  End Class

End Namespace
