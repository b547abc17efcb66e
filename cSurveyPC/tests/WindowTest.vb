Imports System.IO
Imports System.Reflection
Imports cSurveyPC.cSurvey.Design
Imports cSurveyPC.cSurvey.Design.Items

Namespace cSurveyPC.Tests
    ' What the window tests share: the window, its private members, the mouse on the map and the PocketTopo sample.
    Friend Module WindowTest
        Friend Const iFlags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

        ' The window as the command line starts it on a first run (no layout left by an earlier window); a survey given is saved and opened.
        Friend Function NewWindow(Optional Survey As cSurvey.cSurvey = Nothing) As frmMain
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Tordebex\cSurvey", False)
            Dim sArgs() As String = {}
            If Survey IsNot Nothing Then
                Dim sFilename As String = Path.Combine(Path.GetTempPath, Path.GetRandomFileName & ".csz")
                Survey.Save(sFilename, cSurvey.cSurvey.SaveOptionsEnum.None)
                sArgs = {sFilename}
            End If
            Dim oForm As New frmMain(New cCommandLineParameters(sArgs))
            oForm.Show()
            Application.DoEvents()
            Return oForm
        End Function

        ' A private field of the window; a WithEvents field is a property over a field of another name.
        Friend Function Field(Form As frmMain, Name As String) As Object
            Dim oField As FieldInfo = GetType(frmMain).GetField(Name, iFlags)
            Return If(oField Is Nothing, GetType(frmMain).GetProperty(Name, iFlags).GetValue(Form), oField.GetValue(Form))
        End Function

        ' Runs a private method of the window.
        Friend Function Run(Form As frmMain, Name As String, ParamArray Args As Object()) As Object
            Return GetType(frmMain).GetMethod(Name, iFlags).Invoke(Form, Args)
        End Function

        Friend Function SurveyOf(Form As frmMain) As cSurvey.cSurvey
            Return Field(Form, "oSurvey")
        End Function

        Friend Function DesignTools(Form As frmMain) As cSurvey.Helper.Editor.cEditDesignTools
            Return Run(Form, "pGetCurrentDesignTools")
        End Function

        ' A key held down (or let go) in the keyboard state that Mono's X11 driver keeps and Control.ModifierKeys reads.
        Friend Sub HoldKey(Key As Keys, Down As Boolean)
            Dim tDriver As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11")
            Dim oKeyboard As Object = tDriver.GetField("Keyboard", iFlags Or BindingFlags.Static).GetValue(tDriver.GetMethod("GetInstance").Invoke(Nothing, Nothing))
            Dim oKeys() As Byte = oKeyboard.GetType.GetField("key_state_table", iFlags).GetValue(oKeyboard)
            oKeys(Key) = If(Down, &H80, 0)
        End Sub

        ' Lets timers and posted messages run.
        Friend Sub Wait()
            For i As Integer = 1 To 30
                Threading.Thread.Sleep(10)
                Application.DoEvents()
            Next
        End Sub

        ' A mouse button pressed (and, with Up, released) on the map at a design point (paint = (design + translation) * zoom).
        Friend Sub MouseDown(Form As frmMain, Button As MouseButtons, Point As PointF, Optional Up As Boolean = False)
            Dim sZoom As Single = Field(Form, "sPaintZoom")
            Dim oTranslation As PointF = Field(Form, "oPaintTranslation")
            Dim oArgs As New MouseEventArgs(Button, 1, CInt((Point.X + oTranslation.X) * sZoom), CInt((Point.Y + oTranslation.Y) * sZoom), 0)
            GetType(Control).GetMethod("OnMouseDown", iFlags).Invoke(Form.picMap, {oArgs})
            If Up Then GetType(Control).GetMethod("OnMouseUp", iFlags).Invoke(Form.picMap, {oArgs})
            Application.DoEvents()
        End Sub

        ' A square border (5,5)-(15,15) in the plan, drawn as one undo step and selected by a left click on its corner.
        Friend Function NewBorder(Form As frmMain) As cItemFreeHandLine
            Dim oBorder As cItemFreeHandLine = CType(SurveyOf(Form).Plan.Layers(cLayers.LayerTypeEnum.Borders), Layers.cLayerBorders).CreateBorder("", "")
            For Each oPoint As PointF In {New PointF(5, 5), New PointF(15, 5), New PointF(15, 15), New PointF(5, 15)}
                oBorder.Points.AddFromPaintPoint(oPoint)
            Next
            DesignTools(Form).TakeUndoSnapshot()
            MouseDown(Form, MouseButtons.Left, New PointF(15, 5), True)
            Return oBorder
        End Function

        ' Types Values into the cells from, to, distance, bearing and inclination of a row of the shots grid.
        Friend Sub TypeShot(Form As frmMain, Row As Integer, ParamArray Values() As String)
            Dim oColumns() As DataGridViewColumn = {Form.colFrom, Form.colTo, Form.colDist, Form.colDirezione, Form.colInclinazione}
            For i As Integer = 0 To Values.Length - 1
                Form.grdSegments.CurrentCell = Form.grdSegments.Rows(Row).Cells(oColumns(i).Index)
                Form.grdSegments.BeginEdit(True)
                Form.grdSegments.EditingControl.Text = Values(i)
                Form.grdSegments.EndEdit()
                Application.DoEvents()
            Next
        End Sub

        ' Runs Action on the first shown form that Match picks, once it is open.
        Private Sub pOnForm(Match As Func(Of Form, Boolean), Action As Action(Of Form))
            Dim oTimer As New Timer With {.Interval = 50}
            AddHandler oTimer.Tick, Sub()
                                        Dim oDialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(o) o.Visible AndAlso Match(o))
                                        If oDialog Is Nothing Then Exit Sub
                                        oTimer.Stop()
                                        Action(oDialog)
                                    End Sub
            oTimer.Start()
        End Sub

        ' Runs Action on the modal dialog of type T once it is open, then closes it.
        Friend Sub OnDialog(Of T As Form)(Action As Action(Of T))
            pOnForm(Function(o) TypeOf o Is T, Sub(oDialog)
                                                   Action(DirectCast(oDialog, T))
                                                   If oDialog.Visible Then oDialog.Close()
                                               End Sub)
        End Sub

        ' Answers the next file dialog (a form of Mono's own, its file name box focused) with Filename.
        Friend Sub OnFileDialog(Filename As String)
            pOnForm(Function(o) o.GetType.Name = "DialogForm", Sub(oDialog)
                                                                  oDialog.ActiveControl.Text = Filename
                                                                  oDialog.AcceptButton.PerformClick()
                                                              End Sub)
        End Sub

        ' Imports a PocketTopo text export (1.0-1.1-1.2, a splay, a plan and a profile border) through the import dialog.
        Friend Sub ImportPocketTopo(Form As frmMain)
            Dim sFilename As String = Path.Combine(Path.GetTempPath, Path.GetRandomFileName & ".txt")
            File.WriteAllText(sFilename, String.Join(vbCrLf, {"TRIP", "DATE 2012-03-04", "DECLINATION 2.50", "DATA",
                "1.0|1.1|123.45|-12.30|5.678|>", "1.1|1.2|200.00|5.00|3.210|<", "1.1||90.00|0.00|1.000|>",
                "PLAN", "STATIONS", "12.5|-3.0|1.0", "0.0|0.0|1.1", "SHOTS", "1.0|1.1|ignored", "POLYLINE BLUE", "1.0|2.0", "3.0|4.0",
                "ELEVATION", "STATIONS", "0.0|0.0|1.0", "POLYLINE RED", "0.0|0.0"}).Replace("|", vbTab))
            OnDialog(Of frmImportPocketTopo)(Sub(oDialog) oDialog.DialogResult = DialogResult.OK)
            Run(Form, "pSurveyLoad", sFilename, False)
            Application.DoEvents()
        End Sub
    End Module
End Namespace
