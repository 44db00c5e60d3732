' Each job of Form1 driven as a user would, against the stand-in reader on 127.0.0.1.
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Round reads this file afresh each time, so a test can rewrite it to change what the next
    ''' round reports.
    ''' </summary>
    Private ReadOnly tagsFile As String = Path.GetTempFileName()
    Private ReadOnly printed As New StringWriter
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own form, reader and tags
    ''' file, and Dispose runs after it.
    ''' </summary>
    Private ReadOnly form As New Form1
    Private device As Reader

    Public Sub New()
        File.WriteAllLines(tagsFile, {"e2003411b802011383258566", "300833B2DDD9014000000001"})
        Console.SetOut(TextWriter.Synchronized(printed))
        device = New Reader(tagsFile, "127.0.0.1")
        form.Show()
        form.Controls("TextBox2").Text = "127.0.0.1"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The reader always binds port 5084, so it must be closed here before the next test's
        ' constructor starts a new one.
        device.Close()
        Pump(5, Function() Light() = Color.Red) ' the lost link is marked before the form goes
        form.Close()
        File.Delete(tagsFile)
    End Sub

    ' Clicks a button through its Click event, as the program joins it, also where the form hides it.
    Private Sub Click(ByVal button As String)
        ' OnClick is protected, so it is called by reflection, and any exception the handler
        ' throws arrives wrapped in a TargetInvocationException.
        GetType(Button).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form.Controls(button), {EventArgs.Empty})
    End Sub

    ' Clicks a button that shows a message box, closes the box and returns its text.
    Private Function ClickForMessage(ByVal button As String) As String
        Dim text As String = Nothing
        ' A Windows Forms timer ticks on the UI thread, and the message box's modal loop keeps
        ' pumping messages, so the tick can find and close the box while Click is still blocked.
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick,
            Sub()
                ' The box is taken to be any open form other than Form1, and its text comes from a
                ' private field by reflection, so this depends on that field's name.
                Dim box = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f IsNot form)
                If box Is Nothing Then Return
                closer.Stop()
                text = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)
                box.Close()
            End Sub
        closer.Start()
        Click(button)
        ' If no box ever opened, text stays Nothing and the caller gets Nothing.
        closer.Dispose()
        Return text
    End Function

    Private Sub Pump(ByVal seconds As Double, Optional ByVal done As Func(Of Boolean) = Nothing)
        ' This runs the form's message loop until done returns True or the time runs out, so with
        ' no done it always waits the full time.
        Dim deadline = Date.Now.AddSeconds(seconds)
        Do While Date.Now < deadline AndAlso (done Is Nothing OrElse Not done())
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ' The grid's rows, EPC to count.
    Private Function Counts() As Dictionary(Of String, String)
        ' The placeholder new row is skipped, and ToDictionary throws on a repeated key, so a grid
        ' listing one EPC twice also fails the test.
        Return CType(form.Controls("grid"), DataGridView).Rows.Cast(Of DataGridViewRow).Where(Function(row) Not row.IsNewRow).
            ToDictionary(Function(row) CStr(row.Cells(0).Value), Function(row) CStr(row.Cells(1).Value))
    End Function

    Private Function Light() As Color
        Return form.Controls("Panel1").BackColor
    End Function

    <Fact>
    Public Sub SetAutoModeSavesTheSettingsOrRejectsAnInvalidAddress()
        form.Controls("TextBox2").Text = "1.2.3"
        Assert.Equal("Invalid IP Address", ClickForMessage("Button2"))
        ' An address with three parts must get the message without ever reaching the reader.
        Assert.DoesNotContain("Connection", printed.ToString())

        form.Controls("TextBox2").Text = "127.0.0.1"
        form.Controls("AntPower").Text = "abc"
        ' A power of "abc" makes the click handler throw, and the test then expects the reader to
        ' see the form's link close within 5 seconds.
        Assert.Throws(Of TargetInvocationException)(Sub() Click("Button2"))
        Pump(5, Function() printed.ToString().Contains("Link closed"))
        Assert.Contains("Link closed", printed.ToString())

        CType(form.Controls("ReaderType"), ComboBox).SelectedIndex = 1
        form.Controls("AntPower").Text = "25"
        Assert.Equal("Set Automode success!!", ClickForMessage("Button2"))
        ' Ports 1 and 2 take the 25 typed in, and ports 3 and 4 keep the 30 dBm from the reader's
        ' defaults.
        Assert.Equal({25.0, 25.0, 30.0, 30.0}, device.Saved.Antennas.Select(Function(antenna) antenna.TxPowerInDbm))
        Assert.Equal(AutoStartMode.Immediate, device.Saved.AutoStart.Mode)
        Assert.True(device.Saved.HoldReportsOnDisconnect)
    End Sub

    <Fact>
    Public Sub TestShowsWhetherTheReaderReads()
        ' Inventorying starts False, and applying auto mode sets AutoStart to Immediate, which
        ' makes the reader's STATUS answer "True".
        Assert.Equal("False", ClickForMessage("Button6"))
        ClickForMessage("Button2")
        Assert.Equal("True", ClickForMessage("Button6"))
    End Sub

    <Fact>
    Public Sub QueryCountsEachHeldReportOnce()
        ClickForMessage("Button2")
        ' After auto mode the form has let go of the link and reports are held, so each round puts
        ' both EPCs in the reader's kept list, twice in all.
        device.Round()
        device.Round()
        Click("Button4")
        Pump(0.5)
        ' QUERYTAGS sends each kept EPC and clears the list, and TagData shows
        ' "e2003411b802011383258566" as the words "E200 3411 B802 0113 8325 8566".
        Assert.Equal(New Dictionary(Of String, String) From {{"E200 3411 B802 0113 8325 8566", "2"}, {"3008 33B2 DDD9 0140 0000 0001", "2"}}, Counts())

        ' On accept the reader set held from HoldReportsOnDisconnect, and no RESUME has cleared
        ' it, so this round is kept again rather than sent, and the next query adds one to each
        ' count.
        device.Round()
        Click("Button4")
        Pump(0.5)
        Assert.Equal({"3", "3"}, Counts().Values)
    End Sub

    <Fact>
    Public Sub StartReadsUntilStopAndReconnectsWhenTheReaderReturns()
        Click("Button1")
        Assert.Equal(Color.Green, Light())
        device.Round()
        Pump(0.5)
        Assert.Equal({"1", "1"}, Counts().Values)

        ' Closing the reader must turn the light red, and the form is expected to reconnect by
        ' itself to the new reader on the same address, keeping the counts so one more round makes
        ' 2.
        device.Close()
        Pump(5, Function() Light() = Color.Red)
        Assert.Equal(Color.Red, Light())
        device = New Reader(tagsFile, "127.0.0.1")
        Pump(5, Function() Light() = Color.Green)
        Assert.Equal(Color.Green, Light())
        device.Round()
        Pump(0.5)
        Assert.Equal({"2", "2"}, Counts().Values)

        Click("Button1")
        Assert.Equal(Color.Red, Light())
        Assert.False(device.Inventorying)

        ' With no reader answering, two clicks must still leave the button reading "Start".
        device.Close()
        Click("Button1")
        Click("Button1")
        Assert.Equal("Start", form.Controls("Button1").Text)
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheGridAndHighLowSwitchesOutput1()
        Click("Button1")
        device.Round()
        Pump(0.5)
        Click("Button3")
        Assert.Empty(Counts())
        ' Label1 holds the total that Clear resets, and the last test expects it to reach 1001.
        Assert.Equal("0", form.Controls("Label1").Text)

        Click("Button5")
        Click("Button5")
        ' Each click flips output 1, so the reader logs "on" and then "off" on consecutive lines.
        Assert.Contains("Output 1 on" & Environment.NewLine & "Output 1 off", printed.ToString())
    End Sub

    <Fact>
    Public Sub CheckIPValidTakesFourNumbersUpTo255()
        ' Rejected in turn are three parts, a part of four digits, a part that is not a number,
        ' and a part above 255.
        For Each address In {"1.2.3", "1.2.3.0001", "1.2.x.4", "1.2.3.256"}
            Assert.False(form.CheckIPValid(address), address)
        Next
        Assert.True(form.CheckIPValid("127.0.0.1"))
    End Sub

    <Fact>
    Public Sub GridCountsEachEpcAndKeepsTheNewest1000()
        File.WriteAllLines(tagsFile, {"0"})
        Click("Button1")
        device.Round()
        ' The wait lets "0" become the oldest row before the large round arrives.
        Pump(5, Function() Counts().Count = 1)
        ' The new file lists "1" to "1000" and then "5" again, so "5" is reported twice and 1001
        ' distinct EPCs have been seen, counting "0".
        File.WriteAllLines(tagsFile, Enumerable.Range(1, 1000).Select(Function(i) i.ToString()).Concat({"5"}))
        device.Round()
        ' The 1001 reports arrive one line each, hence the long wait, and a one-digit EPC like "5"
        ' shows as a single word, "5".
        Pump(30, Function() form.Controls("Label1").Text = "1001" AndAlso Counts().ContainsKey("5") AndAlso Counts()("5") = "2")
        Dim grid = Counts()
        Assert.Equal(1000, grid.Count)
        ' The grid keeps only the newest 1000 EPCs, so "0", the oldest, must be gone while the
        ' label still counts it.
        Assert.False(grid.ContainsKey("0"))
        Assert.Equal("2", grid("5"))
    End Sub
End Class
