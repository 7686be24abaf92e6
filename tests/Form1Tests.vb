' IP-Config's jobs through Form1 as the program shows it, with the device stand-in of stubs/ on
' loopback. Only the adapter lo (127.0.0.1) is ever checked: a broadcast from it stays on this machine.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' xUnit builds a new instance, and so a new Form1, for each test and calls Dispose after it; with
''' parallel runs turned off for the assembly, only one test at a time holds UDP port 60001.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ReadOnly form As New Form1()
    ''' <summary>
    ''' Set only by ScanDevice, so it stays Nothing in tests that never scan.
    ''' </summary>
    Dim device As Device

    Public Sub New()
        ' DoEvents lets queued window messages be handled before a test reads the form's controls.
        form.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
        If device IsNot Nothing Then device.Close()
    End Sub

    ' Checks or unchecks lo and selects it, as a click on it does
    Private Sub ClickLoopback(check As Boolean)
        Dim lo As Integer = form.CheckedListBox1.Items.IndexOf("lo")
        ' Clearing first makes the SelectedIndex assignment a real change, so the list raises its
        ' selection event even when lo was already selected; IndexOf gives -1 if lo is missing,
        ' and SetItemChecked then throws.
        form.CheckedListBox1.ClearSelected()
        form.CheckedListBox1.SetItemChecked(lo, check)
        form.CheckedListBox1.SelectedIndex = lo
    End Sub

    ' Starts the device stand-in, checks lo and scans
    Private Sub ScanDevice()
        ' The values that later tests expect back in the grid and in the boxes.
        device = New Device({"10.1.2.3", "255.255.255.0", "10.1.2.1", "00-11-22-33-44-AA", "Sensor-A", "FW 1.2", "123456"})
        ClickLoopback(True)
        form.scan_button.PerformClick()
    End Sub

    Private Sub ClickCell(column As Integer, row As Integer)
        ' OnCellClick is protected, so reflection calls it to raise CellClick as a mouse click
        ' would; the arguments go column first, then row.
        GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.devices_grid, {New DataGridViewCellEventArgs(column, row)})
    End Sub

    Private Function Cell(row As Integer, column As Integer) As String
        ' Takes row first, then column, the reverse of ClickCell.
        Return form.devices_grid.Rows(row).Cells(column).Value
    End Function

    Private Function Boxes() As TextBox()
        ' IP, mask, then gateway, each from first to fourth octet, the order the expected lists
        ' use.
        Return {form.ip_addr1, form.ip_addr2, form.ip_addr3, form.ip_addr4, form.subnet1, form.subnet2, form.subnet3, form.subnet4, form.gateway1, form.gateway2, form.gateway3, form.gateway4}
    End Function

    ' Types a key into a box; True where the box refuses it
    Private Function KeyRefused(box As TextBox, key As Char) As Boolean
        Dim e As New KeyPressEventArgs(key)
        ' A KeyPress handler that sets Handled to True has refused the key.
        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {e})
        Return e.Handled
    End Function

    <Fact>
    Public Sub Start_ShowsEmptyGridAndAdapters()
        Assert.Equal("IP-Config V1.00", form.Text)
        ' One hundred numbered rows, 1 to 100, exist before any scan.
        Assert.Equal(100, form.devices_grid.Rows.Count)
        Assert.Equal(1, Val(Cell(0, 0)))
        Assert.Equal(100, Val(Cell(99, 0)))
        Assert.Equal({"No.", "IP-Address", "MAC", "Device", "FW", "SN", "Action"}, form.devices_grid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Name))
        Assert.Contains("lo", form.CheckedListBox1.Items.Cast(Of String))
        Assert.False(form.scan_button.Enabled)
        Assert.False(form.write_button.Enabled)
    End Sub

    <Fact>
    Public Sub ChooseAdapters_ListsAndClearsTheAdaptersAddresses()
        ClickLoopback(True)
        ' Checking lo lists its one address, already checked.
        Assert.Equal({"127.0.0.1"}, form.CheckedListBox2.Items.Cast(Of Object).Select(Function(a) a.ToString))
        Assert.True(form.CheckedListBox2.GetItemChecked(0))
        Assert.True(form.scan_button.Enabled)

        ClickLoopback(False)
        Assert.Empty(form.CheckedListBox2.Items)
        Assert.False(form.scan_button.Enabled)
    End Sub

    <Fact>
    Public Sub Scan_ListsEachDevice()
        Dim second As New Device({"10.1.2.4", "255.255.255.0", "10.1.2.1", "00-11-22-33-44-BB", "Sensor-B", "FW 1.3", "654321"})
        ScanDevice()
        ' Only the device field is closed by Dispose, so this one is closed here.
        second.Close()
        Dim row As Integer = If(Cell(0, 1) = "10.1.2.3", 0, 1)      ' the two answers come in either order
        Assert.Equal("10.1.2.3", Cell(row, 1))
        Assert.Equal("00-11-22-33-44-AA", Cell(row, 2))
        Assert.Equal("Sensor-A".PadRight(16), Cell(row, 3))
        Assert.Equal("FW 1.2".PadRight(16), Cell(row, 4))
        Assert.Equal("123456", Cell(row, 5))
        Assert.Equal("Go to website", Cell(row, 6))
        Assert.Equal("10.1.2.4", Cell(1 - row, 1))
        ' Only two devices answered, so the third row stays empty.
        Assert.Equal("", Cell(2, 1))
    End Sub

    ' Scans lo while a fake device on port 60001 answers with these datagrams, in this order
    Private Sub ScanWithAnswers(ParamArray answers()() As Byte)
        ' A plain socket in place of Device, so the test can send any bytes; the 5-second timeout
        ' makes Receive throw if no scan arrives, ending the thread so Join returns.
        Using fake As New Net.Sockets.UdpClient(60001)
            fake.Client.ReceiveTimeout = 5000
            Dim answer As New Threading.Thread(Sub()
                                                   Dim sender As New Net.IPEndPoint(Net.IPAddress.Any, 0)
                                                   Try
                                                       fake.Receive(sender)
                                                       Threading.Thread.Sleep(40)
                                                       For Each a In answers
                                                           fake.Send(a, a.Length, sender)
                                                       Next
                                                   Catch ex As Net.Sockets.SocketException
                                                   End Try
                                               End Sub)
            answer.Start()
            ClickLoopback(True)
            form.scan_button.PerformClick()
            ' Joining before the Using ends keeps the socket open until every answer is sent.
            answer.Join()
        End Using
    End Sub

    ' The coded answer of the device stand-in to a scan, with this IP address
    Private Function AnswerOf(ip As String) As Byte()
        Dim dev As New Device({ip, "255.255.255.0", "10.1.2.1", "00-11-22-33-44-AA", "Sensor-A", "FW 1.2", "123456"})
        Using asker As New Net.Sockets.UdpClient(New Net.IPEndPoint(Net.IPAddress.Loopback, 0))
            asker.Send({}, 0, New Net.IPEndPoint(Net.IPAddress.Loopback, 60001))
            AnswerOf = asker.Receive(New Net.IPEndPoint(Net.IPAddress.Any, 0))
        End Using
        ' Frees port 60001, which ScanWithAnswers binds without ReuseAddress.
        dev.Close()
    End Function

    <Fact>
    Public Sub Scan_IgnoresAnAnswerWithAWrongCrc()
        ScanWithAnswers(New Byte(57) {})        ' 58 bytes that fail the CRC32
        Assert.Equal("", Cell(0, 1))
        Assert.False(form.devices_grid.Enabled)
    End Sub

    <Fact>
    Public Sub Scan_ListsANewDeviceAfterARepeatedAnswer()
        Dim first As Byte() = AnswerOf("10.1.2.3"), second As Byte() = AnswerOf("10.1.2.4")
        ' The repeated first answer must not take a second row, and the new device after it must
        ' still be listed.
        ScanWithAnswers(first, first, second)
        Assert.Equal({"10.1.2.3", "10.1.2.4", ""}, {Cell(0, 1), Cell(1, 1), Cell(2, 1)})
    End Sub

    <Fact>
    Public Sub Scan_WithItsPortTaken_ListsNothing()
        Using holder As New Net.Sockets.UdpClient()
            holder.Client.SetSocketOption(Net.Sockets.SocketOptionLevel.Socket, Net.Sockets.SocketOptionName.ReuseAddress, False)
            holder.Client.Bind(New Net.IPEndPoint(Net.IPAddress.Any, 60000))
            ScanDevice()
        End Using
        Assert.Equal("", Cell(0, 1))
    End Sub

    <Fact>
    Public Sub SelectAndEdit_FillsTheBoxesAndChecksEachOctet()
        ScanDevice()
        ClickCell(1, 0)
        Assert.Equal({"10", "1", "2", "3", "255", "255", "255", "0", "10", "1", "2", "1"}, Boxes.Select(Function(b) b.Text))
        Assert.All(Boxes, Sub(b) Assert.True(b.Enabled))
        ' The test expects the write button off until a box is edited.
        Assert.False(form.write_button.Enabled)

        form.ip_addr4.Text = "4"
        Assert.True(form.write_button.Enabled)
        Assert.True(KeyRefused(form.subnet1, "a"c))
        Assert.False(KeyRefused(form.subnet1, "7"c))
        ' 256 lies outside the octet range 0 to 255, so the box is emptied and writing stays off.
        form.gateway2.Text = "256"
        Assert.Equal("", form.gateway2.Text)
        Assert.False(form.write_button.Enabled)

        ClickCell(1, 1)         ' a row with no device empties and locks the boxes
        Assert.All(Boxes, Sub(b) Assert.Equal("", b.Text))
        Assert.All(Boxes, Sub(b) Assert.False(b.Enabled))
    End Sub

    <Fact>
    Public Sub SendToDevice_GivesTheDeviceItsNewAddress()
        ScanDevice()
        ClickCell(1, 0)
        form.ip_addr4.Text = "9"
        Dim closer As New Timer With {.Interval = 300}     ' closes the MsgBox that ends write_button_Click
        ' The handler closes any open form other than the main one and stops the timer.
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                        If f IsNot form Then f.Close() : closer.Stop()
                                    Next
                                End Sub
        closer.Start()
        form.write_button.PerformClick()
        closer.Dispose()

        form.scan_button.PerformClick()
        Assert.Equal("10.1.2.9", Cell(0, 1))
    End Sub

    <Fact>
    Public Sub GoToWebsite_HandsTheDevicesPageToTheOpener()
        Dim browser As String = Path.GetTempFileName(), opened As String = browser & ".url"
        File.WriteAllText(browser, "#!/bin/sh" & vbLf & "echo ""$1"" > " & opened & vbLf)
        Process.Start("chmod", "+x " & browser).WaitForExit()
        Environment.SetEnvironmentVariable("BROWSER", browser)
        ScanDevice()
        ' Column 6 is Action, whose cells read "Go to website".
        ClickCell(6, 0)
        ' Waits up to 100 × 100 ms = 10 seconds for the script to run.
        For i As Integer = 1 To 100
            If File.Exists(opened) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        ' The shell's redirection creates the file before echo writes to it, so a short pause lets
        ' the address land.
        Threading.Thread.Sleep(100)
        Assert.Equal("http://10.1.2.3", File.ReadAllText(opened).Trim())
    End Sub
End Class
