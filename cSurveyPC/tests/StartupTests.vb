Namespace cSurveyPC.Tests
    Public Class StartupTests
        <Fact>
        Public Sub MainFormLoads()
            Using oForm As New frmMain(New cCommandLineParameters({}))
                oForm.Show()
                Application.DoEvents()
                Assert.True(oForm.Visible)
                ' The zoom menu is expected as the fourth top-level entry of the main menu.
                Assert.Same(oForm.mnuZoom, oForm.MainMenuStrip.Items(3))
                ' The main toolbar sits in a panel whose parent is tsMain.
                Assert.Same(oForm.tsMain, oForm.tbMain.Parent.Parent)
                oForm.Close()
            End Using
        End Sub
    End Class
End Namespace
