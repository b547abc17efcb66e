Namespace cSurveyPC
    ''' <summary>
    ''' Lists the saved workspaces (one XML document a file in a folder), saves the current one,
    ''' applies and deletes them.
    ''' </summary>
    Public Class frmManageWorkspaces
        Inherits cForm

        ''' <summary>
        ''' Carries one XmlDocument to the handlers: on save they fill it, on apply they read it.
        ''' </summary>
        Public Class cManageWorkspacesStateEventArgs
            Inherits EventArgs

            Private oDocument As Xml.XmlDocument

            Public Sub New(Document As Xml.XmlDocument)
                oDocument = Document
            End Sub

            Public ReadOnly Property Document As Xml.XmlDocument
                Get
                    Return oDocument
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Raised on save with a document whose only node is an empty workspace root; whatever
        ''' handlers add under it is what gets written to the file.
        ''' </summary>
        Public Event OnGetWorkspaceState(Sender As Object, e As cManageWorkspacesStateEventArgs)
        ''' <summary>
        ''' Raised on apply with the document just loaded from the selected workspace's file.
        ''' </summary>
        Public Event OnSetWorkspaceState(Sender As Object, e As cManageWorkspacesStateEventArgs)

        ''' <summary>
        ''' Folder holding one .xml file per workspace; the name listed is the file name without its
        ''' extension.
        ''' </summary>
        Private sPath As String

        Public Sub New(WorkspacesPath As String)
            InitializeComponent()
            sPath = WorkspacesPath
            ' The folder need not exist yet; pRefresh then leaves the list empty until the first
            ' save creates it.
            pRefresh()
        End Sub

        Private Sub pRefresh()
            lstWorkspaces.Items.Clear()
            If IO.Directory.Exists(sPath) Then
                ' Sorted by full path, which within the one folder sorts by workspace name.
                For Each sFile As String In IO.Directory.GetFiles(sPath, "*.xml").OrderBy(Function(s) s)
                    lstWorkspaces.Items.Add(IO.Path.GetFileNameWithoutExtension(sFile))
                Next
            End If
        End Sub

        Private Function pFilename(Name As String) As String
            ' For example, the name "Wide" gives "Wide.xml" inside the workspaces folder; save,
            ' apply and delete all go through this, so a listed name maps back to its file.
            Return IO.Path.Combine(sPath, Name & ".xml")
        End Function

        Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
            Dim sName As String = txtName.Text.Trim
            ' A blank or whitespace-only name saves nothing.
            If sName = "" Then Exit Sub
            Dim oDocument As New Xml.XmlDocument
            oDocument.AppendChild(oDocument.CreateElement("workspace"))
            RaiseEvent OnGetWorkspaceState(Me, New cManageWorkspacesStateEventArgs(oDocument))
            ' Creates the folder on the first save and does nothing if it exists; saving under a
            ' name already listed overwrites that file.
            IO.Directory.CreateDirectory(sPath)
            oDocument.Save(pFilename(sName))
            pRefresh()
        End Sub

        Private Sub cmdApply_Click(sender As Object, e As EventArgs) Handles cmdApply.Click
            If lstWorkspaces.SelectedItem Is Nothing Then Exit Sub
            Dim oDocument As New Xml.XmlDocument
            ' SelectedItem is the name string pRefresh added, so the path is rebuilt from it.
            oDocument.Load(pFilename(lstWorkspaces.SelectedItem))
            RaiseEvent OnSetWorkspaceState(Me, New cManageWorkspacesStateEventArgs(oDocument))
        End Sub

        Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
            If lstWorkspaces.SelectedItem Is Nothing Then Exit Sub
            ' The list is reread afterwards so the deleted name disappears.
            IO.File.Delete(pFilename(lstWorkspaces.SelectedItem))
            pRefresh()
        End Sub
    End Class
End Namespace
