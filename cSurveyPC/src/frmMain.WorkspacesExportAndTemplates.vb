' Saves and restores workspaces, exports the survey as KML and single items as SVG, and handles
' the filter, sign, image and template commands of the main form. A workspace moves in two
' directions. On save, frmManageWorkspaces raises OnGetWorkspaceState and the form writes toolbar
' visibility, toolbar positions and the dock layout into the root of an XML document. On apply,
' the same attributes are copied into the user's registry settings and the dock and toolbar
' loaders then run. The flags bDisableFilterItemEvent and bDisabledObjectPropertyEvent let code
' set controls without their handlers acting. oGalleryIndex and oTemplates are caches that are
' rebuilt from their folders after those folders change.
Imports System.IO
Imports cSurveyPC.cSurvey
Imports cSurveyPC.cSurvey.Design
Imports cSurveyPC.cSurvey.Helper
Imports DevExpress.XtraTreeList
Imports Microsoft.Win32

Namespace cSurveyPC
Partial Public Class frmMain
   Inherits cForm

#Region "Main -----------------------------------------------------------------------------------"
#End Region

#Region "Multi selection -----------------------------------------------------------------------"
   ''' <summary>
   ''' Brushes and pens owned by the form; Dispose releases each one that is not Nothing.
   ''' </summary>
   Private oMultiSelBrush1 As System.Drawing.SolidBrush
   Private oMultiSelPen1 As System.Drawing.Pen
   Private oMultiSelBrush2 As System.Drawing.SolidBrush
   Private oMultiSelPen2 As System.Drawing.Pen
   Private oMultiSelBrush3 As System.Drawing.SolidBrush
   Private oMultiSelPen3 As System.Drawing.Pen
#End Region

#Region "Device forms --------------------------------------------------------------------------"
   ''' <summary>
   ''' While True, the filter handlers below do nothing, so controls can be set from code without
   ''' toggling the filter a second time.
   ''' </summary>
   Private bDisableFilterItemEvent As Boolean
   ''' <summary>
   ''' While True, the sign and image property handlers do nothing. Each of them also expects the
   ''' current item to be of the type it assigns it to.
   ''' </summary>
   Private bDisabledObjectPropertyEvent As Boolean
   ''' <summary>
   ''' Kept here rather than read from a toolbar, and stored in the workspace as viewpenbar.
   ''' </summary>
   Private bShowPenBar As Boolean
#End Region

#Region "Cursors -------------------------------------------------------------------------------"
   ''' <summary>
   ''' Both cursors are released in Dispose when set.
   ''' </summary>
   Private oOpenHandCursor As System.Windows.Forms.Cursor
   Private oClosedHandCursor As System.Windows.Forms.Cursor
#End Region

#Region "Filename ------------------------------------------------------------------------------"
#End Region

#Region "Workspace -----------------------------------------------------------------------------"
   ''' <summary>
   ''' The registry is written, and the key closed by the Using block, before pDockStateLoad and
   ''' pToolbarStateLoad run.
   ''' </summary>
   Private Sub pWorkspaceApply(ByVal Document As System.Xml.XmlDocument)

      Using oKey As Microsoft.Win32.RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Tordebex\cSurvey", RegistryKeyPermissionCheck.ReadWriteSubTree)
         ' Missing visibility attributes default to 1 for the main, view, layer and tools bars and
         ' to 0 for the pens, workspaces and pen bars.
         oKey.SetValue("user.viewmainbar", modXML.GetAttributeValue(Document.DocumentElement, "viewmainbar", 1))
         oKey.SetValue("user.viewviewbar", modXML.GetAttributeValue(Document.DocumentElement, "viewviewbar", 1))
         oKey.SetValue("user.viewlayerbar", modXML.GetAttributeValue(Document.DocumentElement, "viewlayerbar", 1))
         oKey.SetValue("user.viewtoolsbar", modXML.GetAttributeValue(Document.DocumentElement, "viewtoolsbar", 1))
         oKey.SetValue("user.viewpensbar", modXML.GetAttributeValue(Document.DocumentElement, "viewpensbar", 0))
         oKey.SetValue("user.viewworkspacesbar", modXML.GetAttributeValue(Document.DocumentElement, "viewworkspacesbar", 0))
         oKey.SetValue("user.viewpenbar", modXML.GetAttributeValue(Document.DocumentElement, "viewpenbar", 0))

         ' A missing position attribute is stored as an empty string.
         oKey.SetValue("user.viewmainbar.position", modXML.GetAttributeValue(Document.DocumentElement, "viewmainbar_position", ""))
         oKey.SetValue("user.viewviewbar.position", modXML.GetAttributeValue(Document.DocumentElement, "viewviewbar_position", ""))
         oKey.SetValue("user.viewlayerbar.position", modXML.GetAttributeValue(Document.DocumentElement, "viewlayerbar_position", ""))
         oKey.SetValue("user.viewtoolsbar.position", modXML.GetAttributeValue(Document.DocumentElement, "viewtoolsbar_position", ""))
         oKey.SetValue("user.viewpensbar.position", modXML.GetAttributeValue(Document.DocumentElement, "viewpensbar_position", ""))
         oKey.SetValue("user.viewworkspacesbar.position", modXML.GetAttributeValue(Document.DocumentElement, "viewworkspacesbar_position", ""))

         ' dockstate is the base64 text written by frmManageWorkspaces_OnGetWorkspaceState. It is
         ' decoded back to the dock panel's XML bytes and stored as a binary value. Text that is
         ' not valid base64 makes FromBase64String throw before the loaders run.
         oKey.SetValue("user.dockstate", System.Convert.FromBase64String(Document.DocumentElement.GetAttribute("dockstate")), RegistryValueKind.Binary)
         oKey.Close()
      End Using

      pDockStateLoad(False)
      pToolbarStateLoad(False)

   End Sub
   ''' <summary>
   ''' The dialog passes the chosen workspace document in the event arguments.
   ''' </summary>
   Private Sub frmManageWorkspaces_OnSetWorkspaceState(Sender As Object, e As frmManageWorkspaces.cManageWorkspacesStateEventArgs)

      'workspace apply!
      pWorkspaceApply(e.Document)

   End Sub
   ''' <summary>
   ''' Mirrors pWorkspaceApply: the attribute names written here must match those read there.
   ''' Visibility is stored as 1 or 0.
   ''' </summary>
   Private Sub frmManageWorkspaces_OnGetWorkspaceState(Sender As Object, e As frmManageWorkspaces.cManageWorkspacesStateEventArgs)

      'workspace load
      Dim root As System.Xml.XmlElement = e.Document.DocumentElement

      root.SetAttribute("viewmainbar", If(tbMain.Visible, 1, 0))
      root.SetAttribute("viewviewbar", IIf(tbView.Visible, 1, 0))
      root.SetAttribute("viewlayerbar", IIf(tbLayers.Visible, 1, 0))
      root.SetAttribute("viewtoolsbar", IIf(tbDesign.Visible, 1, 0))
      root.SetAttribute("viewpensbar", IIf(tbPens.Visible, 1, 0))
      root.SetAttribute("viewlogbar", IIf(oDockConsole.Visible, 1, 0))
      root.SetAttribute("viewworkspacesbar", IIf(tbWorkspaces.Visible, 1, 0))
      root.SetAttribute("viewpenbar", If(bShowPenBar, 1, 0))

      ' Positions are strings from modToolbars.SaveToolbarPosition and are read back under the
      ' same names with a "_position" suffix.
      root.SetAttribute("viewmainbar_position", modToolbars.SaveToolbarPosition(tbMain))
      root.SetAttribute("viewviewbar_position", modToolbars.SaveToolbarPosition(tbView))
      root.SetAttribute("viewlayerbar_position", modToolbars.SaveToolbarPosition(tbLayers))
      root.SetAttribute("viewtoolsbar_position", modToolbars.SaveToolbarPosition(tbDesign))
      root.SetAttribute("viewpensbar_position", modToolbars.SaveToolbarPosition(tbPens))
      root.SetAttribute("viewworkspacesbar_position", modToolbars.SaveToolbarPosition(tbWorkspaces))

      ' The dock layout is serialised as UTF-8 XML into memory, then turned into base64 so it fits
      ' in a single attribute.
      Using oMemoryStream As New MemoryStream
         oDockPanel.SaveAsXml(oMemoryStream, System.Text.Encoding.UTF8)
         root.SetAttribute("dockstate", System.Convert.ToBase64String(oMemoryStream.ToArray))
      End Using

   End Sub
   Private Sub btnWorkspacesManage_Click(sender As Object, e As EventArgs) Handles btnWorkspacesManage.Click

      pWorkspacesManage()

   End Sub
   ''' <summary>
   ''' Application.UserAppDataPath ends in a version folder, and GetDirectoryName removes it. The
   ''' "workspaces" folder therefore sits beside the version folders and is shared by every version.
   ''' </summary>
   Private ReadOnly Property sWorkspacesPath As String
      Get
         Return Path.Combine(Path.GetDirectoryName(Application.UserAppDataPath), "workspaces")
      End Get
   End Property
   ''' <summary>
   ''' The handlers are attached to this dialog instance only and go away with it. The lists are
   ''' rebuilt after the dialog closes, so they show whatever files are in the folder then.
   ''' </summary>
   Private Sub pWorkspacesManage()

      Using oForm As New frmManageWorkspaces(sWorkspacesPath)
         AddHandler oForm.OnGetWorkspaceState, AddressOf frmManageWorkspaces_OnGetWorkspaceState
         AddHandler oForm.OnSetWorkspaceState, AddressOf frmManageWorkspaces_OnSetWorkspaceState
         oForm.ShowDialog(Me)
      End Using
      pWorkspacesMenuAndToolbarUpdate()

   End Sub
   ''' <summary>
   ''' Lists the saved workspaces in the View menu and on the workspaces toolbar, each applying its document.
   ''' </summary>
   Private Sub pWorkspacesMenuAndToolbarUpdate()

      ' Only items whose Tag is a String are removed; those are the entries added below, which
      ' carry a file path. ToList copies the selection so the collection can be changed while
      ' looping. Menu entries go into the menu that holds mnuViewWorkspacesRestore, after its
      ' existing items.
      For Each oItems As ToolStripItemCollection In {mnuViewWorkspacesRestore.Owner.Items, tbWorkspaces.Items}
         For Each oItem As ToolStripItem In oItems.OfType(Of ToolStripItem).Where(Function(o) TypeOf o.Tag Is String).ToList
            oItems.Remove(oItem)
         Next
      Next
      ' Without the folder, no workspace entries are listed.
      If Not Directory.Exists(sWorkspacesPath) Then Exit Sub
      ' Files are sorted by full path, which within one folder is by name. Each caption is the
      ' file name without extension, and each Tag is the full path.
      For Each sFile As String In Directory.GetFiles(sWorkspacesPath, "*.xml").OrderBy(Function(f) f)
         mnuViewWorkspacesRestore.Owner.Items.Add(New ToolStripMenuItem(Path.GetFileNameWithoutExtension(sFile), Nothing, AddressOf pWorkspaceItem_Click) With {.Tag = sFile})
         ' Each button is inserted at the current index of btnWorkspaceSep2, which moves forward
         ' each time. For example, a.xml then b.xml gives a, b, separator, so the sort order is
         ' kept.
         tbWorkspaces.Items.Insert(tbWorkspaces.Items.IndexOf(btnWorkspaceSep2), New ToolStripButton(Path.GetFileNameWithoutExtension(sFile), Nothing, AddressOf pWorkspaceItem_Click) With {.Tag = sFile})
      Next
      ' Changing items does not raise VisibleChanged, so the handler is run by hand.
      tbPensWorkspaces_VisibleChanged(tbWorkspaces, EventArgs.Empty)

   End Sub
   ''' <summary>
   ''' sender.Tag is the path stored when the entry was built. XmlDocument.Load throws if the file
   ''' is missing or is not well-formed XML.
   ''' </summary>
   Private Sub pWorkspaceItem_Click(sender As Object, e As EventArgs)

      Dim oDocument As New System.Xml.XmlDocument
      oDocument.Load(sender.Tag)
      pWorkspaceApply(oDocument)

   End Sub
#End Region

#Region "Export ---------------------------------------------------------------------------------"
   ''' <summary>
   ''' Runs each time the menu opens. 3D export needs oHolos to have redrawn at least once. Track
   ''' export needs GPS enabled, a base reference point, and Coordinate(False) of that point to be
   ''' False; pGPSCoordinate relies on that base point.
   ''' </summary>
   Private Sub mnuFileExport_DropDownOpening(sender As Object, e As EventArgs) Handles mnuFileExport.DropDownOpening

      mnuFileExport3D.Enabled = oHolos.RedrawCount > 0

      Dim oGPSBaseEntity As cTrigPoint = oSurvey.TrigPoints.GetGPSBaseReferencePoint()
      mnuFileExportTrack.Enabled = oSurvey.Properties.GPS.Enabled AndAlso oGPSBaseEntity IsNot Nothing AndAlso Not oGPSBaseEntity.Coordinate(False)

   End Sub
   ''' <summary>
   ''' Same rules as the File menu for the toolbar drop-down; both must be changed together.
   ''' </summary>
   Private Sub btnExport_DropDownOpening(sender As Object, e As EventArgs) Handles btnExport.DropDownOpening

      btnExport3D.Enabled = oHolos.RedrawCount > 0

      Dim oGPSBaseEntity As cTrigPoint = oSurvey.TrigPoints.GetGPSBaseReferencePoint()
      btnExportTrack.Enabled = oSurvey.Properties.GPS.Enabled AndAlso oGPSBaseEntity IsNot Nothing AndAlso Not oGPSBaseEntity.Coordinate(False)

   End Sub

   ' The Therion pad's 3D export.
   Private Sub mnuFileExport3D_Click(sender As Object, e As EventArgs) Handles mnuFileExport3D.Click, btnExport3D.Click
      ' The Therion pad handler is called directly, with Nothing as sender and new arguments.
      ' Failure comes back through Error and Output.
      Dim oArgs As New frmTherionPad.cOnTherionPadEventArgs
      frmThP_OnExport3D(Nothing, oArgs)
      If oArgs.Error Then MsgBox(oArgs.Output, MsgBoxStyle.Exclamation)
   End Sub

   ''' <summary>
   ''' The default name is the current survey's name with .kml; nothing is written unless the dialog
   ''' returns OK.
   ''' </summary>
   Private Sub mnuFileExportTrack_Click(sender As Object, e As EventArgs) Handles mnuFileExportTrack.Click, btnExportTrack.Click
      Using oDlg As New SaveFileDialog
         oDlg.Filter = GetLocalizedString("main.filetypeKML") & " (*.KML)|*.KML"
         oDlg.FileName = Path.GetFileNameWithoutExtension(Me.sFilename) & ".kml"
         If oDlg.ShowDialog(Me) = DialogResult.OK Then pSurveyExportTrack(oDlg.FileName)
      End Using
   End Sub

   ' The calculated stations and legs as a KML track.
   Private Sub pSurveyExportTrack(Filename As String)
      ' Each name is passed through SecurityElement.Escape, so characters such as < or & in a
      ' station name do not break the XML. One Placemark is written per calculated station, then
      ' one per leg.
      Dim oKml As New Text.StringBuilder("<?xml version=""1.0"" encoding=""UTF-8""?><kml xmlns=""http://www.opengis.net/kml/2.2""><Document>")
      For Each oTrigPoint As cTrigPoint In oSurvey.TrigPoints.Where(Function(oItem) oItem.IsCalculated)
         oKml.Append("<Placemark><name>" & Security.SecurityElement.Escape(oTrigPoint.Name) & "</name><Point><coordinates>" & pKmlCoordinates(oTrigPoint) & "</coordinates></Point></Placemark>")
      Next
      ' Legs are kept only when both end stations exist, so the name lookups below succeed. A leg
      ' becomes a two-point LineString only if both ends are calculated.
      For Each oSegment As cSegment In oSurvey.Segments.Where(Function(oItem) oSurvey.TrigPoints.Contains(oItem.From) AndAlso oSurvey.TrigPoints.Contains(oItem.To))
         If oSurvey.TrigPoints(oSegment.From).IsCalculated AndAlso oSurvey.TrigPoints(oSegment.To).IsCalculated Then
            oKml.Append("<Placemark><name>" & Security.SecurityElement.Escape(oSegment.From & " - " & oSegment.To) & "</name><LineString><coordinates>" & pKmlCoordinates(oSurvey.TrigPoints(oSegment.From)) & " " & pKmlCoordinates(oSurvey.TrigPoints(oSegment.To)) & "</coordinates></LineString></Placemark>")
         End If
      Next
      ' File.WriteAllText overwrites any existing file and writes UTF-8, matching the declaration.
      File.WriteAllText(Filename, oKml.Append("</Document></kml>").ToString)
   End Sub

   ' KML's "longitude,latitude,altitude" of a station.
   Private Function pKmlCoordinates(TrigPoint As cTrigPoint) As String
      ' pGPSCoordinate returns latitude, longitude, altitude, while KML wants longitude first,
      ' hence the order 1, 0, 2. "R" with the invariant culture gives round-trip digits and a dot
      ' as decimal separator, so the commas are only separators. For example, latitude 45.5,
      ' longitude 9.2 and altitude 300 give "9.2,45.5,300".
      Dim dValues() As Double = pGPSCoordinate(TrigPoint.East, TrigPoint.North, TrigPoint.Elevation)
      Return String.Join(",", {dValues(1), dValues(0), dValues(2)}.Select(Function(dValue) dValue.ToString("R", Globalization.CultureInfo.InvariantCulture)))
   End Function

   ' Latitude, longitude and altitude of a point East, North and Elevation metres from the origin, worked
   ' out from the base station's GPS coordinate on a local flat earth.
   Private Function pGPSCoordinate(East As Double, North As Double, Elevation As Double) As Double()
      ' The base point must exist; the export entries are enabled only when it does. dBase holds
      ' latitude and longitude in degrees and altitude in metres, in that order.
      Dim oBase As cTrigPoint = oSurvey.TrigPoints.GetGPSBaseReferencePoint()
      Dim dBase() As Double = oBase.GPSCoordinate
      Dim dRadius As Double = 6371000
      ' 1000 m north gives 1000 / 6371000 rad, about 0.00899 degrees. At latitude 60 the cosine is
      ' 0.5, so 1000 m east is about 0.01799 degrees. The altitude adds the elevation difference
      ' from the base point.
      Return {dBase(0) + (North - oBase.North) / dRadius * 180 / Math.PI,
              dBase(1) + (East - oBase.East) / (dRadius * Math.Cos(dBase(0) * Math.PI / 180)) * 180 / Math.PI,
              dBase(2) + Elevation - oBase.Elevation}
   End Function
#End Region

#Region "Filters --------------------------------------------------------------------------------"
   ''' <summary>
   ''' The whiteboard check box sets the value from its own state, while the toolbar button flips
   ''' the current value.
   ''' </summary>
   Private Sub chkLayerWhiteboard_CheckedChanged(sender As Object, e As EventArgs) Handles chkLayerWhiteboard.CheckedChanged

      If Not Me.bDisableFilterItemEvent Then

         pGetCurrentDesignTools.FilterWhiteBoard = chkLayerWhiteboard.Checked
         pMapInvalidate()

      End If

   End Sub
   Private Sub chkLayerInvertFilter_Click(sender As Object, e As EventArgs) Handles chkLayerInvertFilter.Click

      If Not Me.bDisableFilterItemEvent Then

         ' Reversed is flipped before FilterApply(True) so the filter is applied with the new
         ' setting, then the map is redrawn.
         pGetCurrentDesignTools.Filter.Reversed = Not pGetCurrentDesignTools.Filter.Reversed
         pGetCurrentDesignTools.FilterApply(True)
         pMapInvalidate()

      End If

   End Sub
   Private Sub btnFilterWhiteboard_Click(sender As Object, e As EventArgs) Handles btnFilterWhiteboard.Click

      If Not Me.bDisableFilterItemEvent Then

         ' Same effect as the whiteboard check box, but toggled from the current design tools
         ' state.
         pGetCurrentDesignTools.FilterWhiteBoard = Not pGetCurrentDesignTools.FilterWhiteBoard
         pMapInvalidate()

      End If

   End Sub
   Private Sub btnFilterInvertFilter_Click(sender As Object, e As EventArgs) Handles btnFilterInvertFilter.Click

      If Not Me.bDisableFilterItemEvent Then

         ' Same steps as the check box: flip, reapply, redraw.
         pGetCurrentDesignTools.Filter.Reversed = Not pGetCurrentDesignTools.Filter.Reversed
         pGetCurrentDesignTools.FilterApply(True)
         pMapInvalidate()

      End If

   End Sub
#End Region

#Region "Import helper -------------------------------------------------------------------------"
   ''' <summary>
   ''' Maps each sign to a gallery location string. It is built on first request and set to Nothing
   ''' after saving into a gallery, so the next request rebuilds it.
   ''' </summary>
   Private oGalleryIndex As Dictionary(Of cSurvey.Design.Items.cIItemSign.SignEnum, String)
   Private Sub oSurvey_OnGetDefaultSignFromGallery(ByVal Sender As cSurvey.cSurvey, ByVal Args As cSurvey.cSurvey.OnGetDefaultSignFromGalleryEventArgs) Handles oSurvey.OnGetDefaultSignFromGallery

      ' The first request loads the galleries and indexes the items of the Sign category.
      If oGalleryIndex Is Nothing Then
         oDockClipart.LoadGalleries()
         Dim oGalleryItems As List(Of Object) = oDockClipart.GetGalleryItems(oDockClipart.GalleryIndexByCategory(Design.Items.cIItem.cItemCategoryEnum.Sign))
         oGalleryIndex = cSurveyPC.cSurvey.cSingsImportHelper.CreateIndex(oGalleryItems)
      End If

      ' A sign not found in the index leaves the arguments unchanged.
      If oGalleryIndex.ContainsKey(Args.Sign) Then
         Dim sFilename As String = oGalleryIndex.Item(Args.Sign)

         If sFilename.StartsWith("file://") Then
            Args.Filename = sFilename.Substring(7)
            Args.DataFormat = Design.Items.cIItemClipartBase.cClipartDataFormatEnum.SVGFile
         ElseIf sFilename.StartsWith("id://") Then
            Args.Filename = sFilename.Substring(5)
            Args.DataFormat = Design.Items.cIItemClipartBase.cClipartDataFormatEnum.SVGResource
         End If

      End If

   End Sub

   ''' <summary>
   ''' Clipart and sign menu entries share this handler.
   ''' </summary>
   Private Sub mnuDesignItemClipartExport_Click(sender As Object, e As EventArgs) Handles mnuDesignItemClipartExport.Click, mnuDesignItemSignExport.Click
      pItemClipartExport()
   End Sub

   Private Sub mnuDesignItemClipartSaveInGallery_Click(sender As Object, e As EventArgs) Handles mnuDesignItemClipartSaveInGallery.Click, mnuDesignItemSignSaveInGallery.Click
      pItemClipartSaveInGallery()
   End Sub

   ''' <summary>
   ''' Without a current item nothing happens. Write errors go to the log and are not shown to the
   ''' user.
   ''' </summary>
   Private Sub pItemClipartExport()
      Dim oItem As cSurvey.Design.cItem = pGetCurrentDesignTools().CurrentItem
      If oItem Is Nothing Then Exit Sub
      Using oDlg As New SaveFileDialog
         oDlg.Filter = "SVG (*.SVG)|*.SVG"
         ' An unnamed item is named after its type.
         oDlg.FileName = If(oItem.Name = "", oItem.Type.ToString, oItem.Name) & ".svg"
         If oDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Try
               File.WriteAllText(oDlg.FileName, pItemToSVG(oItem))
            Catch ex As Exception
               pLogAdd(ex)
            End Try
         End If
      End Using
   End Sub

   ' The item goes into the gallery of its category (a folder of the galleries folder), which is then re-read.
   Private Sub pItemClipartSaveInGallery()
      Dim oItem As cSurvey.Design.cItem = pGetCurrentDesignTools().CurrentItem
      If oItem Is Nothing Then Exit Sub
      Try
         ' The folder is galleries\<category in lower case> under the startup path;
         ' CreateDirectory does nothing if it already exists.
         Dim sFolder As String = Path.Combine(Application.StartupPath, "galleries", oItem.Category.ToString.ToLower)
         Directory.CreateDirectory(sFolder)
         ' An unnamed item gets its type plus a timestamp to the second. WriteAllText overwrites a
         ' file of the same name.
         Dim sName As String = If(oItem.Name = "", oItem.Type.ToString & " " & Now.ToString("yyyyMMddHHmmss"), oItem.Name)
         File.WriteAllText(Path.Combine(sFolder, sName & ".svg"), pItemToSVG(oItem))
         oDockClipart.LoadGalleries()
         ' Cleared after the reload so the next sign lookup indexes the new gallery contents.
         oGalleryIndex = Nothing
      Catch ex As Exception
         pLogAdd(ex)
      End Try
   End Sub

   ' An SVG holding the item as drawn, 100 pixels a metre.
   Private Function pItemToSVG(Item As cSurvey.Design.cItem) As String
      Dim oBounds As RectangleF = Item.GetBounds
      ' Adds 0.5 m on every side. For example, a 2 by 1 m item becomes 3 by 2 m, which gives 300
      ' by 200 pixels.
      oBounds.Inflate(0.5, 0.5)
      ' Math.Max keeps each size at least 1, since a Bitmap cannot have a zero dimension.
      Dim iWidth As Integer = Math.Max(1, CInt(oBounds.Width * 100)), iHeight As Integer = Math.Max(1, CInt(oBounds.Height * 100))
      Using oImage As New Bitmap(iWidth, iHeight), oStream As New MemoryStream
         Using oGraphics As Graphics = Graphics.FromImage(oImage)
            oGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' GDI+ prepends transforms by default, so points are translated first and then scaled.
            ' The bounds' top-left corner lands at pixel 0,0.
            oGraphics.ScaleTransform(100, 100)
            oGraphics.TranslateTransform(-oBounds.Left, -oBounds.Top)
            Item.Paint(oGraphics, oCurrentOptions, Nothing)
         End Using
         oImage.Save(oStream, Imaging.ImageFormat.Png)
         ' The SVG only wraps the PNG as a base64 data URI in an image element sized to the
         ' bitmap; it holds no vector shapes.
         Return "<svg xmlns=""http://www.w3.org/2000/svg"" xmlns:xlink=""http://www.w3.org/1999/xlink"" width=""" & iWidth & """ height=""" & iHeight & """>" &
            "<image width=""" & iWidth & """ height=""" & iHeight & """ xlink:href=""data:image/png;base64," & Convert.ToBase64String(oStream.ToArray) & """/></svg>"
      End Using
   End Function
#End Region

#Region "Table sign update ---------------------------------------------------------------------"
   Private Sub cboPropSignFlip_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPropSignFlip.SelectedIndexChanged

      ' The change is applied, then the undo snapshot is taken so it records the new state, then
      ' the map is redrawn. The combo index is stored as the flip value, so the combo order must
      ' match those values.
      If Not bDisabledObjectPropertyEvent Then

         Dim oDesignTools As Editor.cEditDesignTools = pGetCurrentDesignTools()
         Dim oItem As cSurvey.Design.Items.cIItemSign = oDesignTools.CurrentItem
         oItem.SignFlip = cboPropSignFlip.SelectedIndex
         oDesignTools.TakeUndoSnapshot()

         pMapInvalidate()

      End If

   End Sub

   Private Sub cboPropSignRotateMode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPropSignRotateMode.SelectedIndexChanged
      If Not bDisabledObjectPropertyEvent Then
         Dim oDesignTools As Editor.cEditDesignTools = pGetCurrentDesignTools()
         Dim oItem As cSurvey.Design.Items.cIItemSign = oDesignTools.CurrentItem
         ' The combo index is stored as the rotate mode value.
         oItem.SignRotateMode = cboPropSignRotateMode.SelectedIndex
         oDesignTools.TakeUndoSnapshot()
         pMapInvalidate()
      End If
   End Sub

   ' The combo follows the order of the sign values (pObjectPropertyLoad).
   Private Sub cboPropSign_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPropSign.SelectedIndexChanged
      If Not bDisabledObjectPropertyEvent Then
         Dim oDesignTools As Editor.cEditDesignTools = pGetCurrentDesignTools()
         Dim oItem As cSurvey.Design.Items.cIItemSign = oDesignTools.CurrentItem
         ' Enum.GetValues returns values sorted by their numeric value, so index 2 selects the
         ' third value in that order.
         oItem.Sign = [Enum].GetValues(GetType(cSurvey.Design.Items.cIItemSign.SignEnum))(cboPropSign.SelectedIndex)
         oDesignTools.TakeUndoSnapshot()
         pMapInvalidate()
      End If
   End Sub

   ' The size changes the sign's bounds, so the panel is reloaded.
   Private Sub cboPropSignSize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPropSignSize.SelectedIndexChanged
      If Not bDisabledObjectPropertyEvent Then
         Dim oDesignTools As Editor.cEditDesignTools = pGetCurrentDesignTools()
         Dim oItem As cSurvey.Design.Items.cIItemSign = oDesignTools.CurrentItem
         ' The combo index is stored as the size value.
         oItem.SignSize = cboPropSignSize.SelectedIndex
         oDesignTools.TakeUndoSnapshot()
         pObjectPropertyLoad()
         pMapInvalidate()
      End If
   End Sub
#End Region

#Region "Templates -----------------------------------------------------------------------------"
   ''' <summary>
   ''' Folder of .csz templates, and the list built from it by pTemplatesEnumerate that is handed to
   ''' frmTemplates.
   ''' </summary>
   Private sTemplatesPath As String
   Private oTemplates As List(Of cTemplateEntry)
   Private Sub mnuFileSaveAsTemplate_Click(sender As Object, e As EventArgs) Handles mnuFileSaveAsTemplate.Click

      ' The third argument is True here and False in mnuFileManageTemplates_Click.
      Using oForm As New frmTemplates(sTemplatesPath, oTemplates, True)

         If oForm.ShowDialog = Windows.Forms.DialogResult.OK Then

            'Save template...
            Dim sFilename As String = Path.Combine(sTemplatesPath, oForm.txtName.Text) & ".csz"
            ' The save options are combined with Or as bit flags.
            pSurveySave(sFilename, True, cSurvey.cSurvey.SaveOptionsEnum.SaveForTemplate Or cSurvey.cSurvey.SaveOptionsEnum.KeepCurrentFilename Or cSurvey.cSurvey.SaveOptionsEnum.ShowResultPanel)

         End If
         ' The list is rebuilt whether or not the dialog returned OK.
         pTemplatesEnumerate()

      End Using

   End Sub
   Private Sub pTemplatesEnumerate()

      ' A new list each time drops stale entries. A missing folder gives an empty list. Entries
      ' are sorted by path.
      oTemplates = New List(Of cTemplateEntry)
      If Directory.Exists(sTemplatesPath) Then
         For Each sFile As String In Directory.GetFiles(sTemplatesPath, "*.csz").OrderBy(Function(f) f)
            oTemplates.Add(New cTemplateEntry(sFile))
         Next
      End If

   End Sub
   Private Sub mnuFileManageTemplates_Click(sender As Object, e As EventArgs) Handles mnuFileManageTemplates.Click

      Using oForm As New frmTemplates(sTemplatesPath, oTemplates, False)
         oForm.ShowDialog()
         ' Re-read after the dialog so the list matches the folder.
         pTemplatesEnumerate()
      End Using

   End Sub
#End Region

#Region "Table image update --------------------------------------------------------------------"
   Private Sub txtPropImageRotateAngle_ValueChanged(sender As Object, e As EventArgs) Handles txtPropImageRotateAngle.ValueChanged

      ' Like the sign handlers, the rotation is set, an undo snapshot taken, the property panel
      ' reloaded and the map redrawn.
      If Not bDisabledObjectPropertyEvent Then

         Dim oDesignTools As Editor.cEditDesignTools = pGetCurrentDesignTools()
         Dim oItem As cSurvey.Design.Items.cIItemImage = oDesignTools.CurrentItem
         oItem.RotateBy = txtPropImageRotateAngle.Value
         oDesignTools.TakeUndoSnapshot()
         pObjectPropertyLoad()
         pMapInvalidate()

      End If

   End Sub
   Private Sub oDockLS_OnFilenameRequest(sender As Object, e As frmLinkedSurveys.cFilenameRequestEventArgs) Handles oDockLS.OnFilenameRequest

      ' The linked surveys panel gets the current survey's file name.
      e.Filename = sFilename

   End Sub
#End Region

   Private Sub frmMain_ImeModeChanged(sender As Object, e As EventArgs) Handles Me.ImeModeChanged

   End Sub

#Region " Windows Form Designer generated code "

   ''' <summary>
   ''' Only when disposing is True are the components, brushes, pens and cursors released. Finally
   ''' makes sure the base Dispose runs even if one of them throws.
   ''' </summary>
   <System.Diagnostics.DebuggerNonUserCode()>
   Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      Try
         If disposing Then
            If Not (components Is Nothing) Then
               components.Dispose()
            End If

            If Not oMultiSelBrush1 Is Nothing Then oMultiSelBrush1.Dispose()
            If Not oMultiSelBrush2 Is Nothing Then oMultiSelBrush2.Dispose()
            If Not oMultiSelBrush3 Is Nothing Then oMultiSelBrush3.Dispose()
            If Not oMultiSelPen1 Is Nothing Then oMultiSelPen1.Dispose()
            If Not oMultiSelPen2 Is Nothing Then oMultiSelPen2.Dispose()
            If Not oMultiSelPen3 Is Nothing Then oMultiSelPen3.Dispose()

            If Not oOpenHandCursor Is Nothing Then oOpenHandCursor.Dispose()
            If Not oClosedHandCursor Is Nothing Then oClosedHandCursor.Dispose()
         End If
      Finally
         MyBase.Dispose(disposing)
      End Try
   End Sub

   'Required by the Windows Form Designer
   Private components As System.ComponentModel.IContainer
#End Region

End Class
End Namespace
