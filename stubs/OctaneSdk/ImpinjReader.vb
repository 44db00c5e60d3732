' Stand-in for the reader vendor's library, which NuGet does not serve (see README.md): a client that
' talks to a reader on TCP port 5084 (here the stand-in reader in stubs/Reader), one line a call and one
' line an answer, and raises the tag reports that the reader sends between the answers.
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Connection and command failures raise a plain Exception here and in Send, where the vendor's
''' library raises OctaneSdkException.
''' </summary>
Public Class ImpinjReader
    Public Property ConnectTimeout As Integer = 5000

    Public Event TagsReported(ByVal sender As ImpinjReader, ByVal report As TagReport)
    Public Event ConnectionLost(ByVal reader As ImpinjReader)

    Private link As TcpClient
    Private writer As StreamWriter
    Private answers As BlockingCollection(Of String)

    Public ReadOnly Property IsConnected As Boolean
        Get
            Return link IsNot Nothing
        End Get
    End Property

    Public Sub Connect(ByVal address As String)
        Disconnect()
        Dim client As New TcpClient
        Try
            If Not client.ConnectAsync(address, 5084).Wait(ConnectTimeout) Then Throw New TimeoutException
        Catch ex As Exception
            client.Close()
            Throw New Exception("No reader answers at " & address, ex)
        End Try
        writer = New StreamWriter(client.GetStream()) With {.AutoFlush = True}
        answers = New BlockingCollection(Of String)
        link = client
        Dim listening As New Thread(Sub() Listen(client, answers)) With {.IsBackground = True}
        listening.Start()
    End Sub

    ' Reads the link until it ends: tag reports are raised here, answers are handed to Send.
    Private Sub Listen(ByVal client As TcpClient, ByVal answers As BlockingCollection(Of String))
        Try
            Dim input As New StreamReader(client.GetStream())
            Dim line = input.ReadLine()
            Do Until line Is Nothing
                If line.StartsWith("TAG ") Then
                    ' Each report holds one tag with only its EPC set, while the vendor's Tag also
                    ' carries fields such as the antenna port and seen times when the report
                    ' settings ask for them.
                    RaiseEvent TagsReported(Me, New TagReport From {New Tag With {.Epc = New TagData(line.Substring(4))}})
                Else
                    answers.Add(line)
                End If
                line = input.ReadLine()
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        End Try
        answers.CompleteAdding()
        If link Is client Then
            link = Nothing
            RaiseEvent ConnectionLost(Me)
        End If
    End Sub

    Private Function Send(ByVal command As String) As String
        If link Is Nothing Then Throw New Exception("Not connected to a reader")
        writer.WriteLine(command)
        Dim answer As String = Nothing
        If Not answers.TryTake(answer, 10000) Then Throw New Exception("The reader did not answer")
        If answer.StartsWith("ERR ") Then Throw New Exception(answer.Substring(4))
        Return Mid(answer, 4)
    End Function

    Public Function QueryDefaultSettings() As Settings
        Return Settings.FromXml(Send("DEFAULTS"))
    End Function

    Public Sub ApplySettings(ByVal settings As Settings)
        Send("APPLY " & settings.ToXml())
    End Sub

    Public Sub SaveSettings()
        Send("SAVE")
    End Sub

    Public Sub Start()
        Send("START")
    End Sub

    Public Sub [Stop]()
        Send("STOP")
    End Sub

    Public Sub ResumeEventsAndReports()
        Send("RESUME")
    End Sub

    Public Sub QueryTags()
        Send("QUERYTAGS")
    End Sub

    Public Sub SetGpo(ByVal port As UShort, ByVal state As Boolean)
        Send("GPO " & port & " " & state)
    End Sub

    Public Function QueryStatus() As Status
        Return New Status With {.IsSingulating = Boolean.Parse(Send("STATUS"))}
    End Function

    Public Sub Disconnect()
        Dim client = link
        link = Nothing
        If client IsNot Nothing Then client.Close()
    End Sub
End Class

''' <summary>
''' The vendor's TagReport lists its tags through a Tags property, but here the report is itself the
''' list.
''' </summary>
Public Class TagReport
    Inherits List(Of Tag)
End Class

Public Class Tag
    Public Property Epc As TagData
End Class

Public Class TagData
    Private ReadOnly hex As String

    Public Sub New(ByVal hex As String)
        Me.hex = hex.ToUpperInvariant()
    End Sub

    ' The EPC in hex, four digits to a word, words separated by a space.
    Public Function ToHexWordString() As String
        Return String.Join(" ", Enumerable.Range(0, (hex.Length + 3) \ 4).Select(Function(i) Mid(hex, i * 4 + 1, 4)))
    End Function
End Class

Public Class Status
    Public Property IsSingulating As Boolean
End Class
