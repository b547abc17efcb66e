Imports WeifenLuo.WinFormsUI.Docking

Namespace cSurveyPC
    ''' <summary>
    ''' Floating dock window of the clipart galleries: each subfolder of the program's "galleries"
    ''' folder is a gallery named after its category, each .svg file in it a clipart.
    ''' </summary>
    Public Class frmClipartPopup
        Inherits DockContent

        Public Class cGalleryItem
            Public Sub New(Name As String, Filename As String)
                Me.Name = Name
                Me.Filename = Filename
            End Sub

            Public ReadOnly Property Name As String
            ' "file://" and the path of the clipart.
            Public ReadOnly Property Filename As String

            Public Overrides Function ToString() As String
                Return Name
            End Function
        End Class

        Private oGalleries As New List(Of KeyValuePair(Of String, List(Of Object)))
        Private lstItems As New ListBox With {.Dock = DockStyle.Fill}

        Public Sub New()
            MyBase.New()
            Text = "Cliparts"
            HideOnClose = True
            Controls.Add(lstItems)
        End Sub

        Public Sub LoadGalleries()
            oGalleries.Clear()
            lstItems.Items.Clear()
            Dim sPath As String = IO.Path.Combine(Application.StartupPath, "galleries")
            If Not IO.Directory.Exists(sPath) Then Exit Sub
            For Each sFolder As String In IO.Directory.GetDirectories(sPath).OrderBy(Function(s) s)
                Dim oItems As New List(Of Object)
                For Each sFile As String In IO.Directory.GetFiles(sFolder, "*.svg").OrderBy(Function(s) s)
                    oItems.Add(New cGalleryItem(IO.Path.GetFileNameWithoutExtension(sFile), "file://" & sFile))
                Next
                oGalleries.Add(New KeyValuePair(Of String, List(Of Object))(IO.Path.GetFileName(sFolder), oItems))
                lstItems.Items.AddRange(oItems.ToArray)
            Next
        End Sub

        ' The gallery of a category, or -1 when there is none.
        Public Function GalleryIndexByCategory(Category As cSurvey.Design.Items.cIItem.cItemCategoryEnum) As Integer
            Return oGalleries.FindIndex(Function(oGallery) String.Equals(oGallery.Key, Category.ToString, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function GetGalleryItems(Index As Integer) As List(Of Object)
            If Index < 0 OrElse Index >= oGalleries.Count Then Return New List(Of Object)
            Return oGalleries(Index).Value
        End Function
    End Class
End Namespace
