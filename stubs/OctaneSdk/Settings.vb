' Stand-in for the reader vendor's library, which NuGet does not serve (see README.md): the reader
' settings, which travel to and from the reader as one line of XmlSerializer output.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Each enum lists only the values this program uses, while the vendor's enums offer more, such as
''' further reader modes and search modes.
''' </summary>
Public Enum ReaderMode
    AutoSetDenseReader
End Enum

Public Enum SearchMode
    DualTarget
End Enum

Public Enum ReportMode
    Individual
End Enum

Public Enum AutoStartMode
    None
    Immediate
End Enum

Public Enum GpoMode
    Normal
End Enum

Public Class Settings
    Public Report As New ReportConfig
    Public ReaderMode As ReaderMode
    Public SearchMode As SearchMode
    Public Session As UShort
    Public Antennas As New AntennaConfigGroup
    Public Keepalives As New KeepaliveConfig
    Public AutoStart As New AutoStartConfig
    Public HoldReportsOnDisconnect As Boolean
    Public Gpos As New GpoConfigGroup

    Private Shared ReadOnly Serializer As New XmlSerializer(GetType(Settings))

    Public Function ToXml() As String
        Dim text As New StringWriter
        Using writer = XmlWriter.Create(text)
            Serializer.Serialize(writer, Me)
        End Using
        Return text.ToString()
    End Function

    Public Shared Function FromXml(ByVal xml As String) As Settings
        Return Serializer.Deserialize(New StringReader(xml))
    End Function
End Class

Public Class ReportConfig
    Public IncludeAntennaPortNumber, IncludeLastSeenTime, IncludeFirstSeenTime As Boolean
    Public Mode As ReportMode
End Class

Public Class AntennaConfig
    Public PortNumber As UShort
    Public IsEnabled, MaxTxPower, MaxRxSensitivity As Boolean
    Public TxPowerInDbm As Double
End Class

Public Class AntennaConfigGroup
    Inherits List(Of AntennaConfig)

    Public Sub EnableAll()
        For Each antenna In Me
            antenna.IsEnabled = True
        Next
    End Sub

    Public Function GetAntenna(ByVal port As UShort) As AntennaConfig
        Return Find(Function(antenna) antenna.PortNumber = port)
    End Function
End Class

Public Class KeepaliveConfig
    Public Enabled, EnableLinkMonitorMode As Boolean
    Public PeriodInMs As UInteger
    Public LinkDownThreshold As UShort
End Class

Public Class AutoStartConfig
    Public Mode As AutoStartMode
End Class

Public Class GpoConfig
    Public PortNumber As UShort
    Public Mode As GpoMode
End Class

Public Class GpoConfigGroup
    Inherits List(Of GpoConfig)

    Public Function GetGpo(ByVal port As UShort) As GpoConfig
        Return Find(Function(gpo) gpo.PortNumber = port)
    End Function
End Class
