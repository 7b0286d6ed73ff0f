Imports Xunit

Public Class Form1Tests
    Private Shared ReadOnly ServerUp As Boolean

    Shared Sub New()
        ' The Orbiter stand-in has one port, so it starts once for the whole run.
        Dim Server As New Threading.Thread(Sub() Orbiter.Simulator.Main({"scenario.txt"}))
        Server.IsBackground = True
        Server.Start()
        Dim Deadline As Date = Now.AddSeconds(20)
        Do Until ServerUp Or Now > Deadline
            Threading.Thread.Sleep(100)
            ServerUp = New OVBIPC.OUIPC().Connect("127.0.0.1")
        Loop
    End Sub

    ''' <summary>
    ''' Pumps the form's messages until the worker thread has enabled the given button again.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal Button As Button)
        Dim Deadline As Date = Now.AddSeconds(30)
        While Not Button.Enabled And Now < Deadline
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        Assert.True(Button.Enabled, "the worker did not finish")
        ' Refresh List enables the buttons twice, after the TLEs and at its end: let the second
        ' through before the next click.
        Application.DoEvents()
    End Sub

    Private Shared Function ConnectedForm() As OrbiterTLE.Form1
        ' Connect shows a message box that waits for a person when nothing answers.
        Assert.True(ServerUp, "the Orbiter stand-in did not start")
        Dim Form As New OrbiterTLE.Form1()
        Form.Show()
        Form.Button1.PerformClick()
        WaitFor(Form.Button2)
        Return Form
    End Function

    Private Shared Function TleLines(ByVal Form As OrbiterTLE.Form1) As String()
        Return Form.TextBox2.Text.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Fact>
    Public Sub ConnectListsAndChecksEarthVesselsWithTheirTles()
        ' A decimal comma in the user's locale changes neither the list nor the TLEs, and Refresh
        ' List writes to the controls on the UI thread only.
        Dim Form As OrbiterTLE.Form1
        Dim WrittenOffThread As Boolean = False
        Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Form = ConnectedForm()
            AddHandler Form.TextBox2.TextChanged, Sub() WrittenOffThread = WrittenOffThread Or Form.InvokeRequired
            Form.Button2.PerformClick()
            WaitFor(Form.Button2)
        Finally
            Globalization.CultureInfo.DefaultThreadCurrentCulture = Nothing
        End Try
        Assert.False(WrittenOffThread, "the worker wrote to the TLE box off the UI thread")
        Assert.Equal({"ISS", "HST", "GEO-1"}, Form.CheckedListBox1.Items.Cast(Of String)())
        Assert.Equal(3, Form.CheckedListBox1.CheckedItems.Count)
        Assert.Contains("ISS                     " & vbCrLf &
                        "1 00000U XX000A   23056.25000000  .00000000  00000-0  00000-0 0   006" & vbCrLf &
                        "2 00000 051.6400 247.4600 0006000 130.5000 325.0300 15.55787992000007" & vbCrLf, Form.TextBox2.Text)
        Dim Lines() As String = TleLines(Form)
        Assert.Equal(9, Lines.Length)
        Assert.Equal("HST", Lines(3).Trim())
        Assert.Equal("GEO-1", Lines(6).Trim())
    End Sub

    <Fact>
    Public Sub MakeTlesShowsOnlyTheCheckedVessel()
        Dim Form As OrbiterTLE.Form1 = ConnectedForm()
        Form.Button4.PerformClick()
        Assert.Equal(0, Form.CheckedListBox1.CheckedItems.Count)
        Form.CheckedListBox1.SetItemChecked(1, True)
        Form.Button5.PerformClick()
        WaitFor(Form.Button5)
        Dim Lines() As String = TleLines(Form)
        Assert.Equal(3, Lines.Length)
        Assert.Equal("HST", Lines(0).Trim())
        Assert.StartsWith("1 00001U XX001A", Lines(1))
        Form.Button3.PerformClick()
        Assert.Equal(3, Form.CheckedListBox1.CheckedItems.Count)
    End Sub

    <Fact>
    Public Sub EccentricityAndAngleRules()
        Dim Form As New OrbiterTLE.Form1()
        Assert.Equal("0147059", Form.CalcEcc(6700000, 6900000))
        Assert.Equal(130.5, Form.Normalize(-229.5), 9)
        Assert.Equal(40.0, Form.Normalize(400), 9)
        Assert.Equal(360.0, Form.Normalize(360))
    End Sub
End Class
