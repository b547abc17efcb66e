' Stand-in for the Therion program (a host program that is not here), run by pSurveyExportToTherion:
' `therion [thconfig]` reads the thconfig, the .th files its `source` lines name (their centreline
' data: from to length compass clino, with `extend left/right`), reduces the legs to station
' coordinates and writes, for each `export` line, its -output file: a text listing of the stations
' (plan: east north; extended: extended elevation; model: east north elevation) and of the legs.
' It writes therion.log beside the thconfig and ends with 1 when something failed.
Imports System.Globalization
Imports System.IO

''' <summary>
''' Every export here produces the same text listing of station coordinates and legs, whatever
''' format the export line asks for, unlike the real program, which writes the requested output
''' format.
''' </summary>
Module Therion
    Private oLog As New Text.StringBuilder

    Function Main(Args As String()) As Integer
        Dim sConfig As String = If(Args.Length > 0, Args(0), "thconfig")
        Dim iResult As Integer = 0
        Try
            pLog("therion stand-in: " & sConfig)
            Dim sFolder As String = Path.GetDirectoryName(Path.GetFullPath(sConfig))
            Dim oLegs As New List(Of String())
            Dim oExports As New List(Of String)
            For Each sLine As String In File.ReadAllLines(sConfig)
                Dim sWords As String() = pWords(sLine)
                If sWords.Length = 0 Then Continue For
                Select Case sWords(0)
                    Case "source"
                        oLegs.AddRange(pReadSource(Path.Combine(sFolder, sWords(1))))
                    Case "export"
                        oExports.Add(sLine.Trim)
                End Select
            Next
            Dim oStations As Dictionary(Of String, Double()) = pReduce(oLegs)
            pLog(oLegs.Count & " legs, " & oStations.Count & " stations")
            For Each sExport As String In oExports
                Dim sWords As String() = pWords(sExport)
                Dim iOutput As Integer = Array.IndexOf(sWords, "-output")
                If iOutput < 0 OrElse iOutput + 1 >= sWords.Length Then
                    pLog("error: no -output in " & sExport)
                    iResult = 1
                    Continue For
                End If
                Dim iProj As Integer = Array.IndexOf(sWords, "-proj")
                Dim sProj As String = If(sWords(1) = "model", "model", If(iProj >= 0, sWords(iProj + 1), "plan"))
                Dim oText As New Text.StringBuilder
                oText.AppendLine("# " & sExport)
                oText.AppendLine("# stations (" & sProj & ")")
                For Each oStation As KeyValuePair(Of String, Double()) In oStations
                    Dim oValues As Double()
                    Select Case sProj
                        Case "model"
                            oValues = {oStation.Value(0), oStation.Value(1), oStation.Value(2)}
                        Case "extended"
                            oValues = {oStation.Value(3), oStation.Value(2)}
                        Case Else
                            oValues = {oStation.Value(0), oStation.Value(1)}
                    End Select
                    oText.AppendLine(oStation.Key & " " & String.Join(" ", oValues.Select(Function(d) d.ToString("0.###", CultureInfo.InvariantCulture))))
                Next
                oText.AppendLine("# legs")
                For Each sLeg As String() In oLegs
                    oText.AppendLine(sLeg(0) & " " & sLeg(1))
                Next
                Dim sOutput As String = Path.Combine(sFolder, sWords(iOutput + 1))
                File.WriteAllText(sOutput, oText.ToString)
                pLog("written " & sOutput)
            Next
        Catch ex As Exception
            pLog("error: " & ex.Message)
            iResult = 1
        End Try
        Try
            File.WriteAllText(Path.Combine(Path.GetDirectoryName(Path.GetFullPath(sConfig)), "therion.log"), oLog.ToString)
        Catch
        End Try
        Return iResult
    End Function

    Private Sub pLog(Text As String)
        Console.WriteLine(Text)
        oLog.AppendLine(Text)
    End Sub

    ' Words split on blanks; a quoted word may hold blanks.
    Private Function pWords(Line As String) As String()
        Dim oWords As New List(Of String)
        For Each oMatch As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(Line, """([^""]*)""|(\S+)")
            oWords.Add(If(oMatch.Groups(1).Success, oMatch.Groups(1).Value, oMatch.Groups(2).Value))
        Next
        Return oWords.ToArray
    End Function

    ' Legs as {from, to, length, compass, clino, extend}; to "-" or "." is a splay.
    Private Function pReadSource(Filename As String) As List(Of String())
        Dim oLegs As New List(Of String())
        Dim bData As Boolean
        Dim sExtend As String = "right"
        For Each sLine As String In File.ReadAllLines(Filename)
            Dim sWords As String() = pWords(sLine)
            If sWords.Length = 0 Then Continue For
            Select Case sWords(0)
                Case "centreline", "centerline"
                    bData = True
                Case "endcentreline", "endcenterline"
                    bData = False
                Case "data"
                    ' Any data style other than normal stops the whole run here, while the real
                    ' program also reads other styles such as diving or cartesian.
                    If sWords.Length < 2 OrElse sWords(1) <> "normal" Then Throw New FormatException("only data normal is read: " & sLine)
                Case "extend"
                    sExtend = sWords(1)
                Case Else
                    ' Columns are always read as from, to, length, compass, clino, whatever order
                    ' the data line names. Declination is ignored, unlike in the real program.
                    If bData AndAlso sWords.Length >= 5 Then oLegs.Add({sWords(0), sWords(1), sWords(2), sWords(3), sWords(4), sExtend})
            End Select
        Next
        Return oLegs
    End Function

    ' Station {east, north, elevation, extended}, from the first leg's From at 0, along the legs.
    Private Function pReduce(Legs As List(Of String())) As Dictionary(Of String, Double())
        Dim oStations As New Dictionary(Of String, Double())
        Dim oLegs As List(Of String()) = Legs.Where(Function(sLeg) sLeg(1) <> "-" AndAlso sLeg(1) <> ".").ToList
        If oLegs.Count = 0 Then Return oStations
        ' Loops are not closed: each station keeps the position from the first leg that reaches
        ' it, unlike the real program's loop adjustment.
        oStations.Add(oLegs(0)(0), {0, 0, 0, 0})
        Dim bMoved As Boolean = True
        Do While bMoved
            bMoved = False
            For Each sLeg As String() In oLegs
                Dim bForward As Boolean = oStations.ContainsKey(sLeg(0)) AndAlso Not oStations.ContainsKey(sLeg(1))
                Dim bBackward As Boolean = oStations.ContainsKey(sLeg(1)) AndAlso Not oStations.ContainsKey(sLeg(0))
                If bForward OrElse bBackward Then
                    Dim dLength As Double = Double.Parse(sLeg(2), CultureInfo.InvariantCulture)
                    Dim dCompass As Double = Double.Parse(sLeg(3), CultureInfo.InvariantCulture) * Math.PI / 180
                    Dim dClino As Double = Double.Parse(sLeg(4), CultureInfo.InvariantCulture) * Math.PI / 180
                    Dim dSign As Double = If(bForward, 1, -1)
                    Dim dHorizontal As Double = dLength * Math.Cos(dClino)
                    Dim oFrom As Double() = oStations(If(bForward, sLeg(0), sLeg(1)))
                    oStations.Add(If(bForward, sLeg(1), sLeg(0)), {oFrom(0) + dSign * dHorizontal * Math.Sin(dCompass), oFrom(1) + dSign * dHorizontal * Math.Cos(dCompass),
                        oFrom(2) + dSign * dLength * Math.Sin(dClino), oFrom(3) + dSign * dHorizontal * If(sLeg(5) = "left", -1, 1)})
                    bMoved = True
                End If
            Next
        Loop
        Return oStations
    End Function
End Module
