' Connects to a running Orbiter simulation through the OUIPC client, lists vessels whose element
' reply starts with Earth and whose orbits make at most 17 revolutions per day, and writes
' two-line element sets for the checked ones into TextBox2. That text can then be saved as ASCII.
' Connecting leads straight into a vessel scan. GetVessels fills and checks the list, then calls
' GetElements on the same worker thread, while Button5 runs GetElements alone on the current list.
' Both workers share the form's single OUIPC connection, and the helper functions turn the
' simulator's MJD, radians and apsis values into TLE fields with checksums.
Option Explicit On
Imports System.Globalization
Imports System.Threading
Public Class Form1
    ''' <summary>
    ''' One connection shared by the UI handlers and both worker threads; Connected is checked
    ''' before any worker starts.
    ''' </summary>
    Public OUIPC As New OVBIPC.OUIPC
    ''' <summary>
    ''' Supplies the two-digit year and the day of year for the TLE epoch.
    ''' </summary>
    Private GregCal As New GregorianCalendar()

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If OUIPC.Connect(TextBox1.Text) Then
            ' sender is this button, reached late-bound through Object; it stays disabled once
            ' connected.
            sender.Text = "Connected"
            sender.Enabled = False
            TextBox1.Enabled = False
            Button2.Enabled = True
            ' Starts the first vessel scan at once, with the same buttons disabled as a manual
            ' refresh.
            Button2_Click(sender, e)
        Else
            MsgBox("Unable to Connect. Make sure that Orbiter is" + vbCrLf + _
                   "running and the OUIPC Module is Activated" + vbCrLf + _
                   "or unblock Orbiter.exe in Windows Firewall.")
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If OUIPC.Connected Then
            'disable buttons
            Button5.Enabled = False
            Button4.Enabled = False
            Button3.Enabled = False
            Button2.Enabled = False

            ' Runs off the UI thread and reaches the controls through Invoke. The worker re-enables
            ' the buttons when it finishes, even after an error. Numbers are read and written in the
            ' invariant culture, as Orbiter sends them and TLEs hold them.
            Dim objThread As New Thread(AddressOf GetVessels)
            objThread.CurrentCulture = CultureInfo.InvariantCulture
            objThread.Start()
        Else
            ' With no live connection the form returns to its disconnected state, so the address
            ' can be edited and Connect pressed again.
            MsgBox("Not Connected!")
            Button3.Enabled = False
            Button4.Enabled = False
            Button5.Enabled = False
            Button2.Enabled = False
            TextBox1.Enabled = True
            Button1.Enabled = True
            Button1.Text = "Connect"
        End If
    End Sub

    ''' <summary>
    ''' End stops the whole process; Thread objects are foreground by default, so a worker still
    ''' querying Orbiter would otherwise keep the process alive.
    ''' </summary>
    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        End
    End Sub

    ''' <summary>
    ''' GetElements reads these check states to decide which vessels to output.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        For i As Integer = 0 To CheckedListBox1.Items.Count - 1
            CheckedListBox1.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        For i As Integer = 0 To CheckedListBox1.Items.Count - 1
            CheckedListBox1.SetItemChecked(i, False)
        Next
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If OUIPC.Connected Then
            'Disable buttons
            Button5.Enabled = False
            Button4.Enabled = False
            Button3.Enabled = False
            Button2.Enabled = False

            ' Regenerates elements for the current list and check states without rescanning
            ' vessels.
            Dim objThread As New Thread(AddressOf GetElements)
            objThread.CurrentCulture = CultureInfo.InvariantCulture
            objThread.Start()
        Else
            MsgBox("Not Connected!")
            Button3.Enabled = False
            Button4.Enabled = False
            Button5.Enabled = False
            Button2.Enabled = False
            Button1.Enabled = True
            TextBox1.Enabled = True
            Button1.Text = "Connect"
        End If
    End Sub

    ''' <summary>
    ''' Turns an MJD into a calendar date, dropping the time of day, by forming the Julian Day
    ''' Number and applying integer Julian-Day-to-Gregorian steps. Example: MJD 51544.25 floors to
    ''' 51544, which gives JDN 2451545, w = 68, d = 99, Year 1999 and q = 11. That leads to Day 1,
    ''' then Month 1 and Year 2000, so the result is 2000-01-01.
    ''' </summary>
    Private Function MJDtoDate(ByVal mjd_in As Double) As DateTime
        Dim Day, Month, Year, Tage As Integer
        Dim rjd, w, x, a, b, c, d, z, q As Double
        rjd = Math.Floor(mjd_in) + 2400000.5
        a = Math.Floor(rjd)
        b = rjd - a + 0.5
        ' rjd always ends in .5 here, so b is always 1 and a becomes rjd + 0.5, the Julian Day
        ' Number.
        If b >= 1 Then
            b = b - 1
            a = a + 1
        End If
        c = a + 68569
        w = Math.Floor((4 * c) / 146097)
        x = 146097 * w
        x = x + 3
        x = x / 4
        x = Math.Floor(x)
        c = Math.Floor(c) - x
        d = 4000 * (c + 1)
        d = d / 1461001
        d = Math.Floor(d)
        Year = 100 * (w - 49) + d
        z = 1461 * d
        Tage = Math.Floor(z / 4)
        c = c - Tage
        c = c + 31
        q = 80 * c
        q = q / 2447
        q = Math.Floor(q)
        Month = q
        c = c - Math.Floor((2447 * Month) / 80)
        Day = c
        ' q runs from 2 for March to 12 for February; q of 11 or 12 gives c = 1, which moves
        ' January and February into the next year and maps them to months 1 and 2.
        c = q / 11
        c = Math.Floor(c)
        Month = q + 2 - (12 * c)
        Year = Year + c
        Return DateSerial(Year, Month, Day)
    End Function

    Public Function Rad2Deg(ByVal Rad As Double) As Double
        Return Rad * (180 / Math.PI)
    End Function

    Public Function CalcEcc(ByVal PeD As Double, ByVal ApD As Double) As String
        Return ((ApD - PeD) / (ApD + PeD)).ToString(".0000000").Substring(1)
    End Function

    ''' <summary>
    ''' Wraps by whole turns. For example, -30 becomes 330 and 725 becomes 5, while exactly 360 is
    ''' left as 360.
    ''' </summary>
    Public Function Normalize(ByVal Val As Double) As Double
        While Val < 0
            Val = Val + 360
        End While
        While Val > 360
            Val = Val - 360
        End While
        Return Val
    End Function

    ''' <summary>
    ''' The TLE line checksum: the sum of the digits, counting each minus sign as 1, modulo 10.
    ''' </summary>
    Public Function Checksum(ByVal Line As String) As Integer
        Dim Sum As Integer = 0
        For Each Ch As Char In Line
            ' Letters, spaces, '+' and '.' add nothing; for example, "-12" sums to 1 + 1 + 2 = 4.
            If Char.IsDigit(Ch) Then Sum = Sum + Val(Ch)
            If Ch = "-" Then Sum = Sum + 1
        Next
        Return Sum Mod 10
    End Function

    Public Sub GetVessels()
        Try
            Dim Count As Integer
            Dim VesselCount As Integer
            Dim VesselName As String
            Dim VesselEle() As String
            Dim simMJD As String
            ' Clears the list first, so vessels from an earlier scan do not remain.
            Invoke(New MethodInvoker(Sub() CheckedListBox1.Items.Clear()))
            VesselCount = OUIPC.QuerySingle("oapi.GetVesselCount")
            For Count = 0 To VesselCount - 1
                'update progress bar
                Invoke(New MethodInvoker(Sub() ProgressBar1.Value = Count / VesselCount * 100))
                'get vessel name
                VesselName = OUIPC.QuerySingle("oapi.Vessel(" & Count & ").GetName")
                ' The name is spliced into a query path that uses '.', '(' and ')' as separators,
                ' so names holding them are skipped.
                If VesselName.Contains(".") = False And VesselName.Contains("(") = False And VesselName.Contains(")") = False Then
                    If OUIPC.QuerySingle("oapi.Vessel(" & VesselName & ").GetElements1").StartsWith("Earth") Then
                        simMJD = OUIPC.QuerySingle("oapi.GetSimMJD")
                        ' Elements are requested relative to Earth at the current simulation MJD;
                        ' index 18 of the comma-split reply is treated as the orbital period in
                        ' seconds.
                        VesselEle = OUIPC.QuerySingle("oapi.Vessel(" & VesselName & ").GetElements2.Earth." & simMJD & ".1").Split(",")
                        '86400 seconds in a day / Orbital Period
                        If 86400 / VesselEle(18) >= 0 And 86400 / VesselEle(18) <= 17 Then
                            Invoke(New MethodInvoker(Sub() CheckedListBox1.Items.Add(VesselName)))
                        End If
                    End If
                End If
            Next
            ' Every vessel found starts checked, so the GetElements call that follows writes all
            ' of them.
            Invoke(New MethodInvoker(Sub()
                                         For Count = 0 To CheckedListBox1.Items.Count - 1
                                             CheckedListBox1.SetItemChecked(Count, True)
                                         Next
                                     End Sub))
            ' Runs on this same worker thread; GetElements re-enables the buttons itself, and the
            ' block below does so again.
            GetElements()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Invoke(New MethodInvoker(Sub()
                                     ProgressBar1.Value = 100
                                     Button5.Enabled = True
                                     Button4.Enabled = True
                                     Button3.Enabled = True
                                     Button2.Enabled = True
                                 End Sub))
    End Sub

    Public Sub GetElements()
        Try
            Dim Count As Integer
            Dim VesselEle() As String
            Dim d As Date
            Dim vesselName, OrbEle1, OrbEle2 As String
            Dim simMJD As String
            Invoke(New MethodInvoker(Sub() TextBox2.Text = ""))
            ' One simulation MJD is read for the whole run, so every vessel's elements refer to
            ' the same instant.
            simMJD = OUIPC.QuerySingle("oapi.GetSimMJD")
            ' The item count is read once on the UI thread and fixes the loop bound.
            For Count = 0 To Invoke(New Func(Of Integer)(Function() CheckedListBox1.Items.Count)) - 1
                'update progress bar
                Invoke(New MethodInvoker(Sub() ProgressBar1.Value = Count / CheckedListBox1.Items.Count * 100))
                If Invoke(New Func(Of Boolean)(Function() CheckedListBox1.GetItemChecked(Count) And Not (CheckedListBox1.Items(Count).Contains(".") Or CheckedListBox1.Items(Count).Contains("(") Or CheckedListBox1.Items(Count).Contains(")")))) Then
                    VesselEle = OUIPC.QuerySingle("oapi.Vessel(" & Invoke(New Func(Of Object)(Function() CheckedListBox1.Items(Count))) & ").GetElements2.Earth." & simMJD & ".1").Split(",")
                    ' The same revolutions-per-day filter as the scan is applied again, so a
                    ' vessel whose orbit has changed since then is left out.
                    If 86400 / VesselEle(18) >= 0 And 86400 / VesselEle(18) <= 17 Then
                        ' Index 7 serves as the epoch MJD: its whole day gives the date here, and
                        ' its fraction fills the epoch's day fraction below.
                        d = MJDtoDate(VesselEle(7))
                        vesselName = Invoke(New Func(Of Object)(Function() CheckedListBox1.Items(Count)))
                        ' TLE name lines are 24 characters; longer names are kept at full length.
                        While vesselName.Length < 24
                            vesselName = vesselName & " " 'pad vesselname out to 24 chars
                        End While
                        ' The catalog number and designator come from the list index, so they
                        ' shift whenever the list changes. The epoch is YYDDD plus the MJD day
                        ' fraction; for example, MJD 51544.25 gives "00001.25000000". Drag terms
                        ' are fixed at zero. Each line ends in its checksum.
                        OrbEle1 = "1 " & Count.ToString("00000") & "U XX" & Count.ToString("000") & "A   " & (GregCal.GetYear(d) Mod 100).ToString("00") & GregCal.GetDayOfYear(d).ToString("000") & (VesselEle(7) Mod 1).ToString(".00000000") & "  .00000000  00000-0  00000-0 0   00"
                        OrbEle2 = "2 " & Count.ToString("00000") & " " & Rad2Deg(VesselEle(3)).ToString("000.0000") & " " & Normalize(Rad2Deg(VesselEle(4))).ToString("000.0000") & " " & CalcEcc(VesselEle(10), VesselEle(11)) & " " & Normalize(Rad2Deg(VesselEle(5) - VesselEle(4))).ToString("000.0000") & " " & Normalize(Rad2Deg(VesselEle(12))).ToString("000.0000") & " " & (86400 / VesselEle(18)).ToString("00.00000000") & "00000"
                        ' The checksum covers the line before its digit is appended, so each line
                        ' reaches 69 characters when every field fits its width.
                        OrbEle1 = OrbEle1 & Checksum(OrbEle1)
                        OrbEle2 = OrbEle2 & Checksum(OrbEle2)
                        ' output to textbox2
                        Invoke(New MethodInvoker(Sub() TextBox2.AppendText(vesselName & vbCrLf & OrbEle1 & vbCrLf & OrbEle2 & vbCrLf)))
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Invoke(New MethodInvoker(Sub()
                                     ProgressBar1.Value = 100
                                     Button5.Enabled = True
                                     Button4.Enabled = True
                                     Button3.Enabled = True
                                     Button2.Enabled = True
                                 End Sub))
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Try
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Overwrites any existing file; Encoding.ASCII turns non-ASCII characters in
                ' vessel names into '?'.
                My.Computer.FileSystem.WriteAllText(SaveFileDialog1.FileName, TextBox2.Text, False, System.Text.Encoding.ASCII)
                MsgBox("Done!")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
