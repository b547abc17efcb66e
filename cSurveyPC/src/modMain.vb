Namespace cSurveyPC
    Public Module modMain
        Public sMachineID As String
        ''' <summary>
        ''' Read once, when the module is first used.
        ''' </summary>
        Public bIsInDebug As Boolean = System.Diagnostics.Debugger.IsAttached

        Private oStrings As System.Resources.ResourceManager
        ''' <summary>
        ''' The keys the message filter has seen go down and not yet up; every read and write takes
        ''' the lock on the set.
        ''' </summary>
        Private oKeysDown As New HashSet(Of Keys)

        ' Records which keys are down, for GetAsyncKeyState.
        Private Class cKeyStateFilter
            Implements IMessageFilter

            ''' <summary>
            ''' Runs for each message the application's loop takes from the queue; returning False
            ''' passes every message on unchanged.
            ''' </summary>
            Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
                Select Case m.Msg
                    ' WParam holds the virtual-key code, so the cast gives a Keys value with no
                    ' modifier bits; auto-repeat sends the key down again, which the set ignores.
                    Case &H100, &H104 'WM_KEYDOWN, WM_SYSKEYDOWN
                        SyncLock oKeysDown
                            oKeysDown.Add(CType(m.WParam.ToInt32(), Keys))
                        End SyncLock
                    Case &H101, &H105 'WM_KEYUP, WM_SYSKEYUP
                        SyncLock oKeysDown
                            ' Removing a key that is not in the set does nothing.
                            oKeysDown.Remove(CType(m.WParam.ToInt32(), Keys))
                        End SyncLock
                End Select
                Return False
            End Function
        End Class

        Public Sub Main(Args() As String)
            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(False)
            ' Added before Application.Run, so every key message of the loop goes through the
            ' filter.
            Application.AddMessageFilter(New cKeyStateFilter)
            ' The window is created once, outside the loop, so each new Run keeps the same form
            ' and its state.
            Dim oMain As New frmMain(New cCommandLineParameters(Args))
            ' An error that escapes the message loop goes where the window's handler errors go (frmMain's
            ' Application.ThreadException handler, the exception manager), and the window runs on.
            Do
                Try
                    Application.Run(oMain)
                    ' A normal end of Run, when the window closes, leaves the loop; after an
                    ' exception Run starts again with the same form, unless it has been disposed
                    ' meanwhile.
                    Exit Do
                Catch ex As Exception
                    Application.OnThreadException(ex)
                End Try
            Loop Until oMain.IsDisposed
        End Sub

        Public Function GetReleaseVersion() As String
            Return Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
        End Function

        Public Function Is32Bit() As Boolean
            ' Pointer size is 4 bytes in a 32-bit process, so this tells the process's bitness,
            ' not the system's.
            Return IntPtr.Size = 4
        End Function

        Public Function GetLocalizedString(Key As String) As String
            ' The resource manager is created on the first call and looks strings up for the
            ' current UI culture.
            If oStrings Is Nothing Then oStrings = New System.Resources.ResourceManager("Strings", Reflection.Assembly.GetExecutingAssembly())
            Dim sText As String = oStrings.GetString(Key)
            ' A key with no string comes back as itself, so the caller still gets text to show.
            If sText Is Nothing Then Return Key
            Return sText
        End Function

        Public Function StringToSingle(Text As String) As Single
            ' With the invariant culture "1.5" reads as 1.5 on every locale; NumberStyles.Float
            ' has no thousands separator, so "1,5" throws FormatException.
            Return Single.Parse(Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture)
        End Function

        Public Function StringToDecimal(Text As String) As Decimal
            Return Decimal.Parse(Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture)
        End Function

        ' Angle in degrees. Design Y grows downwards, so a positive angle turns the point clockwise
        ' on screen, as a bearing grows: RotatePoint(p, -declination) takes a declination off.
        Public Function RotatePoint(Point As PointF, Angle As Single) As PointF
            ' Degrees to radians: 90 becomes pi / 2.
            Dim dAngle As Double = Angle * Math.PI / 180
            Dim dCos As Double = Math.Cos(dAngle)
            Dim dSin As Double = Math.Sin(dAngle)
            ' Rotating (1, 0) by 90 gives (0, 1), which lies below the origin on screen.
            Return New PointF(Point.X * dCos - Point.Y * dSin, Point.X * dSin + Point.Y * dCos)
        End Function

        ' Inverse of the map paint transform: ScaleTransform(Zoom, Zoom) then
        ' TranslateTransform(Translation.X, Translation.Y), i.e. paint = (design + Translation) * Zoom.
        Public Function FromPaintPoint(Point As Point, Zoom As Single, Translation As PointF) As PointF
            ' With Zoom 2 and Translation (10, 5), paint point (40, 30) gives (20 - 10, 15 - 5) =
            ' (10, 10), and (10 + 10) * 2 = 40, (10 + 5) * 2 = 30 brings it back.
            Return New PointF(Point.X / Zoom - Translation.X, Point.Y / Zoom - Translation.Y)
        End Function

        ' Managed stand-in for the user32 call: non-zero while the key is down.
        Public Function GetAsyncKeyState(vKey As Keys) As Short
            SyncLock oKeysDown
                ' Only the high bit is set, as the user32 call does for a key down; as a Short
                ' that is negative, so a test for non-zero and one for less than zero both see the
                ' key down.
                If oKeysDown.Contains(vKey) Then Return &H8000S
            End SyncLock
            Return 0
        End Function

        ' "state,x,y,width,height"
        Public Function WindowSettingsToString(Form As Form) As String
            ' A maximized or minimized form gives its RestoreBounds, so the saved size is the
            ' normal one; a maximized form at 100,50 sized 800 by 600 gives "2,100,50,800,600".
            Dim oBounds As Rectangle = If(Form.WindowState = FormWindowState.Normal, Form.Bounds, Form.RestoreBounds)
            Return String.Join(",", New Integer() {Form.WindowState, oBounds.X, oBounds.Y, oBounds.Width, oBounds.Height})
        End Function

        Public Sub StringToWindowSettings(Settings As Object, Form As Form)
            Dim sParts() As String = CStr(Settings).Split(","c)
            ' Exactly five fields are accepted; a field that is not an integer makes Integer.Parse
            ' throw.
            If sParts.Length <> 5 Then Throw New FormatException("Bad window settings")
            Dim iValues(4) As Integer
            For i As Integer = 0 To 4
                iValues(i) = Integer.Parse(sParts(i), Globalization.CultureInfo.InvariantCulture)
            Next
            ' A manual start position makes the form use the bounds set here instead of its
            ' default placement.
            Form.StartPosition = FormStartPosition.Manual
            Form.Bounds = New Rectangle(iValues(1), iValues(2), iValues(3), iValues(4))
            ' The state is set after the bounds, so a form that opens maximized still returns to
            ' the saved size when restored.
            Form.WindowState = iValues(0)
        End Sub
    End Module
End Namespace
