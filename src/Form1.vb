' A Windows Forms front end for an Impinj RFID reader, with every handler sharing one ImpinjReader
' instance. The Start button connects, configures and starts inventory, and tag reports arrive on
' the library's thread. They are marshalled to the UI thread and counted per EPC in a grid kept to
' about 1000 rows. While running, a timer reconnects whenever the status panel is red, and
' ConnectionLost turns it red. Other buttons save an autostart configuration, pull held reports or
' show singulation status over short-lived connections, and one toggles GPO 1.
Imports Impinj.OctaneSdk

Public Class Form1
    ''' <summary>
    ''' This one reader object is connected and disconnected repeatedly by StartRead, StopRead and
    ''' the short-lived button handlers.
    ''' </summary>
    Dim reader As New ImpinjReader

    ''' <summary>
    ''' Captured from TextBox2 only when Start is pressed, so timer reconnects keep using that
    ''' address even if the text box changes later.
    ''' </summary>
    Public readerip As String
    Public Function CheckIPValid(ByVal strIP As String) As Boolean
        Dim arr() = strIP.Split("."c)
        If arr.Length <> 4 Then
            Return False
        End If
        Dim maxValue As Short = 255
        For Each i In arr
            ' Rejects padded parts such as "0001" before parsing, which would otherwise parse to 1
            ' and pass.
            If i.Length > 3 Then
                Return False
            End If
            Dim intTemp As Integer
            If Not Integer.TryParse(i, intTemp) Then
                Return False
            End If
            If intTemp < 0 OrElse intTemp > maxValue Then
                Return False
            End If
        Next
        Return True

    End Function
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The button caption doubles as the running/stopped state.
        If Button1.Text = "Start" Then
            Button1.Text = "Stop"
            readerip = TextBox2.Text
            ' The timer is enabled before the first attempt, so a failed connect leaves the panel
            ' red and is retried on the next tick.
            Timer1.Enabled = True
            StartRead()
            ' StartRead swallows its exceptions, so IsConnected is the only sign that it
            ' succeeded.
            If reader.IsConnected = True Then

                Panel1.BackColor = Color.Green
            Else
                Panel1.BackColor = Color.Red
            End If
        Else
            StopRead()
            Timer1.Enabled = False
            Panel1.BackColor = Color.Red
            Button1.Text = "Start"
        End If

    End Sub
    Private Sub StartRead()


        Try

            ' Limits how long Connect can block the UI thread, which matters because the timer may
            ' call this repeatedly.
            reader.ConnectTimeout = 1000
            reader.Connect(readerip)

            Dim settings As Settings = reader.QueryDefaultSettings

            settings.Report.IncludeAntennaPortNumber = True
            settings.Report.IncludeLastSeenTime = True
            settings.ReaderMode = ReaderMode.AutoSetDenseReader
            settings.SearchMode = SearchMode.DualTarget
            settings.Session = 2
            settings.Antennas.EnableAll()

            settings.Antennas.GetAntenna(1).MaxTxPower = True
            settings.Antennas.GetAntenna(1).MaxRxSensitivity = True
            settings.Antennas.GetAntenna(2).MaxTxPower = True
            settings.Antennas.GetAntenna(2).MaxRxSensitivity = True
            settings.Antennas.GetAntenna(3).MaxTxPower = True
            settings.Antennas.GetAntenna(3).MaxRxSensitivity = True
            settings.Antennas.GetAntenna(4).MaxTxPower = True
            settings.Antennas.GetAntenna(4).MaxRxSensitivity = True
            ' Keepalives every 3000 ms, with link monitoring and a threshold of 5, let the library
            ' detect a dead link and raise ConnectionLost.
            settings.Keepalives.Enabled = True
            settings.Keepalives.PeriodInMs = 3000
            settings.Keepalives.EnableLinkMonitorMode = True
            settings.Keepalives.LinkDownThreshold = 5

            ' Removing before adding keeps exactly one subscription although StartRead runs again
            ' on every reconnect. Without this, each retry would add another handler.
            RemoveHandler reader.ConnectionLost, AddressOf ConnectionLost
            AddHandler reader.ConnectionLost, AddressOf ConnectionLost
            reader.ApplySettings(settings)


            'Tell the reader to call the method "OnTagsReported" 
            'whenever a report is available
            RemoveHandler reader.TagsReported, AddressOf OnTagsReported
            AddHandler reader.TagsReported, AddressOf OnTagsReported

            'Start
            reader.Start()




        Catch ex As Exception
            ' On any failure, drop the connection and go red so Timer1_Tick tries again.
            If reader.IsConnected Then reader.Disconnect()
            Panel1.BackColor = Color.Red
        End Try


    End Sub
    ''' <summary>
    ''' This method is the callback. It is called each time a report is available.
    ''' </summary>
    ''' <param name="sender">A reference to the reader firing the callback</param>
    ''' <param name="report">A reference to the report</param>
    Private Sub OnTagsReported(ByVal sender As ImpinjReader, ByVal report As TagReport)

        ' This event handler is called asynchronously 
        ' when tag reports are available.
        ' Loop through each tag in the report 
        ' and add the data to the grid.
        For Each tag As Tag In report
            ' The EPC hex string is the grid key used to find and count a tag.
            AppendToGrid(tag.Epc.ToHexWordString)
        Next

    End Sub
    ''' <summary>
    ''' The delegate matches OnUpdateGrid's signature so the call can be queued on the UI thread.
    ''' </summary>
    Public Delegate Sub UpdateGridCallback(ByVal text As String)

    Private Sub AppendToGrid(ByVal msg As String)

        ' Controls are not thread-safe, so we need to 
        ' use the BeginInvoke method to marshal the call to the proper thread.
        If Me.InvokeRequired Then

            Dim d As New UpdateGridCallback(AddressOf OnUpdateGrid)

            ' BeginInvoke queues the update without waiting, so the reader's thread is not blocked
            ' by the UI.
            grid.BeginInvoke(d, msg)
        Else
            OnUpdateGrid(msg)
        End If


    End Sub

    'Here's the method that actually updates the control. 
    Private Sub OnUpdateGrid(ByVal msg As String)
        Dim EpcIndex As Integer

        Dim bfound As Boolean = False

        ' A linear search over every row except the last, done only when more than one row exists.
        ' There is no early exit, so the last matching row wins.
        If grid.Rows.Count > 1 Then
            For i As Integer = 0 To grid.Rows.Count - 2

                If msg = grid(0, i).Value Then
                    bfound = True
                    EpcIndex = i
                End If
            Next
        End If
        If bfound Then
            ' Counts are stored as text, so they are parsed, incremented and written back; for
            ' example "4" becomes "5".
            Dim ct = Convert.ToInt32(grid(1, EpcIndex).Value)

            ct += 1
            grid(1, EpcIndex).Value = ct.ToString
        Else

            ' A new EPC is inserted at the top with a count of 1, which pushes older entries down.
            grid.Rows.Insert(0)
            grid(0, 0).Value = msg
            grid(1, 0).Value = "1"

            Dim iRowcount As Integer
            iRowcount = grid.Rows.Count - 1
            ' Once the count passes 1000, the row just above the last one is removed, which is the
            ' oldest entry. For example, with Count 1002, iRowcount is 1001 and row 1000 is
            ' removed, while the label still shows 1001.
            If iRowcount > 1000 Then
                grid.Rows.RemoveAt(grid.Rows.Count - 2)

            End If
            Label1.Text = iRowcount.ToString
        End If

    End Sub

    Private Sub StopRead()
        ' Stop is only sent while connected, but Disconnect is always called.
        If reader.IsConnected Then reader.Stop()
        reader.Disconnect()
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Resets every count; the label goes back to zero to match.
        grid.Rows.Clear()
        Label1.Text = "0"
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Index 0 makes SetAutoMode configure antennas 3 and 4 as well.
        ReaderType.SelectedIndex = 0

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The address is checked only here; Start uses TextBox2 without this check.
        If CheckIPValid(TextBox2.Text) Then
            SetAutoMode()
        Else
            MessageBox.Show("Invalid IP Address")
        End If


    End Sub
    ''' <summary>
    ''' Connect is outside the Try, so a failed connect skips both Disconnect and the success
    ''' message. The saved settings make the reader inventory on its own with AutoStart Immediate
    ''' and hold reports while no client is connected, and Button4 later collects them.
    ''' </summary>
    Private Sub SetAutoMode()
        reader.Connect(TextBox2.Text)
        Try
            Dim settings As Settings = reader.QueryDefaultSettings
            settings.Report.Mode = ReportMode.Individual
            settings.Report.IncludeAntennaPortNumber = True
            settings.Report.IncludeFirstSeenTime = True
            settings.ReaderMode = ReaderMode.AutoSetDenseReader
            settings.SearchMode = SearchMode.DualTarget
            settings.Session = 2
            settings.Antennas.EnableAll()
            settings.Antennas.GetAntenna(1).MaxRxSensitivity = True
            ' The text is converted implicitly to a number; non-numeric input throws, Finally
            ' disconnects, and no success message appears.
            settings.Antennas.GetAntenna(1).TxPowerInDbm = AntPower.Text
            settings.Antennas.GetAntenna(2).MaxRxSensitivity = True
            settings.Antennas.GetAntenna(2).TxPowerInDbm = AntPower.Text
            ' All antennas were enabled above, but only index 0 sets sensitivity and power on
            ' ports 3 and 4.
            If ReaderType.SelectedIndex = 0 Then
                settings.Antennas.GetAntenna(3).MaxRxSensitivity = True
                settings.Antennas.GetAntenna(3).TxPowerInDbm = AntPower.Text

                settings.Antennas.GetAntenna(4).MaxRxSensitivity = True
                settings.Antennas.GetAntenna(4).TxPowerInDbm = AntPower.Text
            End If

            settings.AutoStart.Mode = AutoStartMode.Immediate
            settings.HoldReportsOnDisconnect = True
            settings.Gpos.GetGpo(1).Mode = GpoMode.Normal
            reader.ApplySettings(settings)
            ' Persists the applied settings on the reader itself rather than only for this
            ' connection.
            reader.SaveSettings()
        Finally
            reader.Disconnect()
        End Try
        MessageBox.Show("Set Automode success!!")
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        reader.Connect(TextBox2.Text)
        Try
            ' The handler is attached before QueryTags, so reports delivered during this short
            ' connection reach the grid before Finally disconnects.
            reader.ResumeEventsAndReports()
            RemoveHandler reader.TagsReported, AddressOf OnTagsReported
            AddHandler reader.TagsReported, AddressOf OnTagsReported
            reader.QueryTags()
        Finally
            reader.Disconnect()
        End Try

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Button5.Text = "High" Then
            Button5.Text = "Low"
            ' The caption shows the state the next click will set, and the call uses the shared
            ' reader as it currently stands.
            reader.SetGpo(1, True)
        Else
            Button5.Text = "High"
            reader.SetGpo(1, False)
        End If


    End Sub
    'Mark the connection as lost
    Private Sub ConnectionLost(ByVal reader As ImpinjReader)
        ' Raised on the library's thread, so the change is marshalled to the UI thread.
        Panel1.BeginInvoke(New MethodInvoker(Sub() Panel1.BackColor = Color.Red))

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Only a red panel triggers a retry, so ticks do nothing while connected.
        If Panel1.BackColor = Color.Red Then
            StartRead()
            If reader.IsConnected = True Then
                Panel1.BackColor = Color.Green
            Else
                Panel1.BackColor = Color.Red
            End If
        End If

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        reader.Connect(TextBox2.Text)
        Try
            Dim readerStatus As Status = reader.QueryStatus
            ' The IsSingulating Boolean is shown as text.
            MessageBox.Show(readerStatus.IsSingulating)
        Finally
            reader.Disconnect()
        End Try
    End Sub
End Class
