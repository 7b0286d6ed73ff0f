' Plain stand-in for the Orbiter space flight simulator with its OUIPC module, a host program that
' is not rebuilt here. It reads a scenario file, holds the simulation still at the scenario's MJD
' and answers the OUIPC queries of OrbiterTLE, one line each, on 127.0.0.1.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading

Public Module Simulator
    Private Class Vessel
        Public Name, Body As String
        ' a in metres; angles in radians at the simulation time
        Public A, E, Inc, LAN, LPe, MnA As Double
    End Class

    Private ReadOnly GM As New Dictionary(Of String, Double) From {{"Earth", 3.986004418E+14}, {"Moon", 4904869500000.0}}
    Private SimMJD As Double
    Private ReadOnly Vessels As New List(Of Vessel)

    Public Sub Main(ByVal Args As String())
        For Each Line As String In File.ReadAllLines(Args(0))
            Dim Fields() As String = Line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If Fields.Length = 0 OrElse Fields(0).StartsWith("#") Then Continue For
            If Fields(0) = "MJD" Then
                SimMJD = Number(Fields(1))
            Else
                Vessels.Add(New Vessel With {.Name = Fields(0), .Body = Fields(1), .A = Number(Fields(2)), .E = Number(Fields(3)),
                    .Inc = Radians(Fields(4)), .LAN = Radians(Fields(5)), .LPe = Radians(Fields(6)), .MnA = Radians(Fields(7))})
            End If
        Next
        Dim Listener As New TcpListener(IPAddress.Loopback, OVBIPC.OUIPC.Port)
        Listener.Start()
        Console.WriteLine("Orbiter stand-in: {0} vessels, listening on 127.0.0.1:{1}", Vessels.Count, OVBIPC.OUIPC.Port)
        Do
            Dim Worker As New Thread(AddressOf Serve)
            Worker.IsBackground = True
            Worker.Start(Listener.AcceptTcpClient())
        Loop
    End Sub

    Private Function Number(ByVal Text As String) As Double
        Return Double.Parse(Text, CultureInfo.InvariantCulture)
    End Function

    Private Function Radians(ByVal Degrees As String) As Double
        Return Number(Degrees) * Math.PI / 180
    End Function

    Private Function Text(ByVal Value As Double) As String
        Return Value.ToString("R", CultureInfo.InvariantCulture)
    End Function

    Private Sub Serve(ByVal Connection As Object)
        Try
            Using Client As TcpClient = Connection, Reader As New StreamReader(Client.GetStream()), Writer As New StreamWriter(Client.GetStream())
                Writer.AutoFlush = True
                Dim Query As String = Reader.ReadLine()
                While Query IsNot Nothing
                    Writer.WriteLine(Answer(Query))
                    Query = Reader.ReadLine()
                End While
            End Using
        Catch ex As IOException
            ' a client that drops its connection ends only its own thread
        End Try
    End Sub

    Private Function Answer(ByVal Query As String) As String
        If Query = "oapi.GetVesselCount" Then Return Vessels.Count.ToString()
        If Query = "oapi.GetSimMJD" Then Return Text(SimMJD)
        Dim Parts As Match = Regex.Match(Query, "^oapi\.Vessel\((.*)\)\.(GetName|GetElements1|GetElements2\.([^.]+)\.(.+)\.[^.]+)$")
        If Not Parts.Success Then Return "ERROR unknown query: " & Query
        If Parts.Groups(2).Value = "GetName" Then
            Dim Index As Integer
            If Integer.TryParse(Parts.Groups(1).Value, Index) AndAlso Index >= 0 AndAlso Index < Vessels.Count Then Return Vessels(Index).Name
            Return "ERROR no vessel at index " & Parts.Groups(1).Value
        End If
        Dim Ship As Vessel = Vessels.Find(Function(v) v.Name = Parts.Groups(1).Value)
        If Ship Is Nothing Then Return "ERROR unknown vessel: " & Parts.Groups(1).Value
        If Parts.Groups(2).Value = "GetElements1" Then Return Elements(Ship, SimMJD)
        If Parts.Groups(3).Value <> Ship.Body Then Return "ERROR " & Ship.Name & " does not orbit " & Parts.Groups(3).Value
        Return Elements(Ship, Number(Parts.Groups(4).Value))
    End Function

    ''' <summary>
    ''' The elements at that MJD, comma-separated, with the fields OrbiterTLE reads: 0 body, 3 inclination,
    ''' 4 longitude of the ascending node, 5 longitude of periapsis, 7 MJD, 10 periapsis distance,
    ''' 11 apoapsis distance, 12 mean anomaly, 18 orbital period. The others stay empty.
    ''' </summary>
    Private Function Elements(ByVal Ship As Vessel, ByVal MJD As Double) As String
        Dim Period As Double = 2 * Math.PI * Math.Sqrt(Ship.A ^ 3 / GM(Ship.Body))
        Dim MnA As Double = (Ship.MnA + 2 * Math.PI / Period * (MJD - SimMJD) * 86400) Mod (2 * Math.PI)
        If MnA < 0 Then MnA = MnA + 2 * Math.PI
        Dim Fields(18) As String
        Fields(0) = Ship.Body
        Fields(3) = Text(Ship.Inc)
        Fields(4) = Text(Ship.LAN)
        Fields(5) = Text(Ship.LPe)
        Fields(7) = Text(MJD)
        Fields(10) = Text(Ship.A * (1 - Ship.E))
        Fields(11) = Text(Ship.A * (1 + Ship.E))
        Fields(12) = Text(MnA)
        Fields(18) = Text(Period)
        Return String.Join(",", Fields)
    End Function
End Module
