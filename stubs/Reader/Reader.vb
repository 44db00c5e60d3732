' Stand-in for the RFID reader device, which this machine does not have (see README.md). It listens on
' TCP port 5084 for the stand-in library in stubs/OctaneSdk, one client at a time, keeps the settings it
' is given and, while it inventories, reports once a second each EPC listed in a tags file.
' Run: Reader.exe TAGSFILE [ADDRESS]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Impinj.OctaneSdk

Public Class Reader
    Public Applied As Settings = Defaults()
    Public Saved As Settings
    Public Inventorying As Boolean

    Private ReadOnly tagsFile As String
    Private ReadOnly listener As TcpListener
    Private ReadOnly gate As New Object
    Private ReadOnly kept As New List(Of String)
    Private client As TcpClient
    Private output As StreamWriter
    Private held As Boolean

    Public Shared Sub Main(ByVal args As String())
        Dim device As New Reader(args(0), If(args.Length > 1, args(1), "127.0.0.1"))
        Do
            Thread.Sleep(1000)
            device.Round()
        Loop
    End Sub

    Public Sub New(ByVal tagsFile As String, ByVal address As String)
        Me.tagsFile = tagsFile
        listener = New TcpListener(IPAddress.Parse(address), 5084)
        listener.Start()
        Console.WriteLine("Listening on {0}:5084", address)
        Dim accepting As New Thread(AddressOf Accept) With {.IsBackground = True}
        accepting.Start()
    End Sub

    Private Sub Accept()
        Do
            Dim newClient As TcpClient
            Try
                newClient = listener.AcceptTcpClient()
            Catch ex As SocketException ' Close stopped the listener
                Return
            End Try
            SyncLock gate
                ' A new client here closes and replaces the connected one, whereas an LLRP reader
                ' refuses a second connection while one is open.
                If client IsNot Nothing Then client.Close()
                client = newClient
                output = New StreamWriter(newClient.GetStream()) With {.AutoFlush = True}
                held = Applied.HoldReportsOnDisconnect
                Console.WriteLine("Connection from {0}{1}", newClient.Client.RemoteEndPoint, If(held, ", reports held", ""))
            End SyncLock
            Dim serving As New Thread(Sub() Serve(newClient)) With {.IsBackground = True}
            serving.Start()
        Loop
    End Sub

    Private Sub Serve(ByVal link As TcpClient)
        Try
            Dim input As New StreamReader(link.GetStream())
            Dim line = input.ReadLine()
            Do Until line Is Nothing
                SyncLock gate
                    If client IsNot link Then Exit Do ' a newer client replaced this one
                    Dim reply As String
                    Try
                        reply = Answer(line)
                    Catch ex As Exception When Not TypeOf ex Is IOException
                        reply = "ERR " & ex.Message
                    End Try
                    output.WriteLine(reply)
                End SyncLock
                line = input.ReadLine()
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        End Try
        SyncLock gate
            If client Is link Then client = Nothing
        End SyncLock
        link.Close()
        Console.WriteLine("Link closed")
    End Sub

    Private Function Answer(ByVal line As String) As String
        Dim words = line.Split(" "c)
        Select Case words(0)
            Case "DEFAULTS"
                Return "OK " & Defaults().ToXml()
            Case "APPLY"
                Applied = Settings.FromXml(line.Substring(6))
                Inventorying = Applied.AutoStart.Mode = AutoStartMode.Immediate
                If Not Applied.HoldReportsOnDisconnect Then held = False
                For Each antenna In Applied.Antennas.Where(Function(a) a.IsEnabled)
                    Console.WriteLine("Antenna {0}: {1}", antenna.PortNumber, If(antenna.MaxTxPower, "max power", antenna.TxPowerInDbm & " dBm"))
                Next
                Console.WriteLine("Settings applied: auto start {0}, hold reports {1}", Applied.AutoStart.Mode, Applied.HoldReportsOnDisconnect)
            Case "SAVE"
                Saved = Applied
                Console.WriteLine("Settings saved")
            Case "START", "STOP"
                Inventorying = words(0) = "START"
                Console.WriteLine(If(Inventorying, "Inventory started", "Inventory stopped"))
            Case "RESUME"
                held = False
            Case "QUERYTAGS"
                kept.ForEach(Sub(epc) output.WriteLine("TAG " & epc))
                kept.Clear()
            Case "GPO"
                Console.WriteLine("Output {0} {1}", words(1), If(Boolean.Parse(words(2)), "on", "off"))
            Case "STATUS"
                Return "OK " & Inventorying
            Case Else
                Return "ERR Unknown command " & words(0)
        End Select
        Return "OK"
    End Function

    ' One inventory round: a report for each EPC of the tags file, read afresh.
    Public Sub Round()
        SyncLock gate
            If Not Inventorying Then Return
            Try
                For Each epc In File.ReadAllLines(tagsFile).Select(Function(l) l.Trim()).Where(Function(l) l <> "" AndAlso Not l.StartsWith("#"))
                    If client IsNot Nothing AndAlso Not held Then
                        output.WriteLine("TAG " & epc)
                    ElseIf Applied.HoldReportsOnDisconnect Then
                        kept.Add(epc)
                    End If
                Next
            Catch ex As IOException ' the client's link broke: Serve ends it
                client.Close()
            End Try
        End SyncLock
    End Sub

    Public Sub Close()
        listener.Stop()
        SyncLock gate
            If client IsNot Nothing Then client.Close()
        End SyncLock
    End Sub

    Private Shared Function Defaults() As Settings
        Dim settings As New Settings
        For port As UShort = 1 To 4
            settings.Antennas.Add(New AntennaConfig With {.PortNumber = port, .TxPowerInDbm = 30})
            settings.Gpos.Add(New GpoConfig With {.PortNumber = port})
        Next
        Return settings
    End Function
End Class
