' Stand-in for OVBIPC, the client library of the Orbiter simulator's OUIPC module, which can't be
' had here. It sends each query as one line over TCP to the simulator (stubs/Orbiter) and reads
' back the one answer line.
Imports System.IO
Imports System.Net.Sockets

Public Class OUIPC
    Public Const Port As Integer = 6464
    Private Client As TcpClient
    Private Reader As StreamReader
    Private Writer As StreamWriter
    Private IsConnected As Boolean

    Public ReadOnly Property Connected() As Boolean
        Get
            Return IsConnected
        End Get
    End Property

    Public Function Connect(ByVal Address As String) As Boolean
        Try
            Client = New TcpClient()
            Client.Connect(Address, Port)
            Reader = New StreamReader(Client.GetStream())
            Writer = New StreamWriter(Client.GetStream())
            Writer.AutoFlush = True
            IsConnected = True
        Catch ex As Exception
            IsConnected = False
        End Try
        Return IsConnected
    End Function

    ''' <summary>
    ''' Sends one query and returns its answer. An ERROR answer or a lost connection raises an
    ''' exception with that text; the lost connection also leaves Connected False.
    ''' </summary>
    Public Function QuerySingle(ByVal Query As String) As String
        Dim Answer As String
        Try
            Writer.WriteLine(Query)
            Answer = Reader.ReadLine()
        Catch ex As IOException
            Answer = Nothing
        End Try
        If Answer Is Nothing Then
            IsConnected = False
            Client.Close()
            Throw New IOException("The connection to Orbiter was lost.")
        End If
        If Answer.StartsWith("ERROR") Then
            Throw New Exception(Answer)
        End If
        Return Answer
    End Function
End Class
