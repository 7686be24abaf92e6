Imports System.Net
Imports System.Net.Sockets
Imports System.Net.NetworkInformation

Public Class Form1
    ''' <summary>
    ''' Indexed by grid row (0 to 99) and octet (0 to 3, most significant first). A scan reply fills
    ''' it; it is read back when a row is clicked, when edits are compared, and as the target
    ''' address of a write. The subnet and gateway arrays below use the same layout.
    ''' </summary>
    Dim ipadr(100, 4) As Byte                       ' Array for IP-Address
    Dim subnet(100, 4) As Byte                      ' Array for Subnet-Mask
    Dim gateway(100, 4) As Byte                     ' Array for Gateway-IP-Address
    ''' <summary>
    ''' Holds the grid row of the last clicked cell. As a Byte it can only hold 0 to 255, so it
    ''' always refers to one of the 100 rows or to nothing usable.
    ''' </summary>
    Dim selected_device As Byte                     ' This variable contains the selected device index
    ''' <summary>
    ''' Shared by two handlers. The scan broadcasts zero bytes of it, so its contents do not matter
    ''' there. The write fills and sends its first 20 bytes.
    ''' </summary>
    Dim snd_data(100) As Byte                       ' This is the sending data array
    Public snd_client As UdpClient                  ' This is the sending client
    ''' <summary>
    ''' Each Receive replaces this array with the datagram just read, so its length becomes that of
    ''' the reply rather than 101.
    ''' </summary>
    Dim rcv_data(100) As Byte                       ' This is the array we read from socket
    Public rcv_client As UdpClient                  ' This is the Server UdpClient
    ''' <summary>
    ''' Passed by reference to Receive, which overwrites it with the address and port of whoever
    ''' sent the datagram.
    ''' </summary>
    Public rcv_ep As New IPEndPoint(IPAddress.Any, 0)   ' This is the client ending point. Also IPAddress.Any means any IP address that is present on localmachine


    ''''''''''''''''' Function to calculate a CRC32 
    Private Function CRC32(ByVal bytes() As Byte, ByVal len As Integer) As UInt32
        ' Computes a bitwise CRC-32 over the first len bytes, feeding bits most significant first,
        ' with the standard generator polynomial, an all-ones start value and no final inversion
        ' or bit reflection. Nothing is done after the last bit, so appending the result
        ' big-endian to the data and running the CRC over both yields 0. scan_Click relies on this
        ' to check replies, and write_button_Click uses it to build its trailer.
        Dim i, j As Integer
        Dim poly As UInt32 = &H4C11DB7
        Dim crc As UInt32 = &HFFFFFFFFUI

        For i = 0 To len - 1
            For j = 7 To 0 Step -1   ' Do for every bit
                ' Compares the top bit of the register with the current data bit, walking j from 7
                ' down to 0 so each byte's most significant bit is fed first. When the two bits
                ' differ, the shifted register is XORed with the polynomial.
                If ((crc >> 31) And &H1) <> ((bytes(i) >> (j And 7)) And &H1) Then
                    ' The shift drops bit 31. UInt32 shifts do not overflow, so the register stays
                    ' exactly 32 bits wide.
                    crc <<= 1
                    crc = crc Xor poly
                Else
                    crc <<= 1
                End If
            Next j
        Next i

        ' With len 0 neither loop runs, and the all-ones start value is returned unchanged.
        Return crc
    End Function


    ''' <summary>
    ''' Builds a fixed grid of 100 rows and 7 columns, and lists every network interface name,
    ''' unchecked, in the first list. Scanning stays disabled until an interface with an IPv4
    ''' address is checked.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Provides some initial settings for the datagridview, info labels, etc.

        Dim ii As Integer               ' Loop counter
        Dim n As NetworkInterface       ' Network interface enumerator


        ' Initialize the datagridview and set initial values
        With devices_grid
            ' The rest of the form addresses columns by number. Column 1 holds the dotted IP that
            ' marks a row as occupied, and column 6 is the clickable action cell.
            .ColumnCount = 7                                         ' Columns: "No.", "IP-Address", "MAC", "Device", "FW", "SN", "ACTION"
            .Columns(0).Width = 40                                   ' Column "No." width
            .Columns(0).Name = "No."                                 ' Column "No." name
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable    ' Disable sorting
            .Columns(0).ReadOnly = True                              ' Cannot change element
            .Columns(1).Width = 120                                  ' Column "IP-Address" width
            .Columns(1).Name = "IP-Address"                          ' Column "IP-Address" name
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable    ' Disable sorting
            ' This is the only column left editable. scan_Click and the cell click handler both
            ' read this cell's text to decide whether a row holds a device.
            .Columns(1).ReadOnly = False                             ' Element is changeable
            .Columns(2).Width = 120                                  ' Column "MAC" width
            .Columns(2).Name = "MAC"                                 ' Column "MAC" name
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable    ' Disable sorting
            .Columns(2).ReadOnly = True                              ' Cannot change element
            .Columns(3).Width = 120                                  ' Column "Device name" width
            .Columns(3).Name = "Device"                              ' Column "Device" name
            .Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable    ' Disable sorting
            .Columns(3).ReadOnly = True                              ' Cannot change element
            .Columns(4).Width = 120                                  ' Column "FW version" width
            .Columns(4).Name = "FW"                                  ' Column "FW" name
            .Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable    ' Disable sorting
            .Columns(4).ReadOnly = True                              ' Cannot change element
            .Columns(5).Width = 120                                  ' Column "Serial Number" width
            .Columns(5).Name = "SN"                                  ' Column "SN" name
            .Columns(5).SortMode = DataGridViewColumnSortMode.NotSortable    ' Disable sorting
            .Columns(5).ReadOnly = True                              ' Cannot change element
            .Columns(6).Width = 120                                  ' Column "Action" width
            .Columns(6).Name = "Action"                              ' Column "Action" name
            .Columns(6).SortMode = DataGridViewColumnSortMode.NotSortable    ' Disable sorting
            .Columns(6).ReadOnly = True                              ' Cannot change element
        End With

        ' Add initial rows

        For ii = 0 To 99
            ' The count of 100 rows matches the first dimension of the address arrays, so every
            ' grid row index has its own slot there.
            devices_grid.Rows.Add(Str(ii))                           ' New row in grid
            ' Str puts a leading space before positive numbers, so the first row shows " 1" and
            ' the last " 100".
            devices_grid.Rows(ii).Cells(0).Value = Str(ii + 1)       ' Add serial number
        Next

        ' Clear all selected cells
        devices_grid.ClearSelection()

        ' Generate the NIC array to provide the network interfaces to work
        Dim nics() As NetworkInterface = NetworkInterface.GetAllNetworkInterfaces

        ' Add all NICs to the check list box
        For Each n In nics
            ' Only names are stored. CheckedListBox1_SelectedValueChanged finds the interface
            ' objects again by comparing these names.
            CheckedListBox1.Items.Add(n.Name, False)
        Next

        ' Stays off until the address list gets at least one IPv4 entry.
        scan_button.Enabled = False
    End Sub

    ''' <summary>
    ''' Resets every row, then opens a receiver on local port 60000. For each checked local IPv4
    ''' address it broadcasts an empty datagram to port 60001 and reads replies until 100 ms pass
    ''' with none. Each reply is unscrambled and checked with CRC32, then added to the first free
    ''' row unless its IP is already listed.
    ''' </summary>
    Private Sub scan_Click(sender As Object, e As EventArgs) Handles scan_button.Click
        Dim xor_key As Byte                  ' Key of the XOR coding
        Dim ffound As Boolean                ' this flag is set when we found one device 
        ' Hold the four serial bytes widened to UInt32, so shifting them by up to 24 bits keeps
        ' every bit.
        Dim b4, b3, b2, b1 As UInt32

        ffound = False

        Try
            ' Clear all entries Initialize the FDs etc
            For ii As Integer = 0 To devices_grid.Rows.Count - 1
                For jj As Integer = 0 To 3
                    ipadr(ii, jj) = 0
                    subnet(ii, jj) = 0
                    gateway(ii, jj) = 0
                Next

                devices_grid.Rows(ii).Cells(1).Value = ""
                devices_grid.Rows(ii).Cells(2).Value = ""
                devices_grid.Rows(ii).Cells(3).Value = ""
                devices_grid.Rows(ii).Cells(4).Value = ""
                devices_grid.Rows(ii).Cells(5).Value = ""
                devices_grid.Rows(ii).Cells(6).Value = ""

                ' The grid stays disabled until at least one device is added below.
                devices_grid.Enabled = False
                devices_grid.SelectionMode = DataGridViewSelectionMode.ColumnHeaderSelect
                devices_grid.ClearSelection()
                ip_addr1.Text = ""
                ip_addr2.Text = ""
                ip_addr3.Text = ""
                ip_addr4.Text = ""
                ip_addr1.Enabled = False
                ip_addr2.Enabled = False
                ip_addr3.Enabled = False
                ip_addr4.Enabled = False
                subnet1.Text = ""
                subnet2.Text = ""
                subnet3.Text = ""
                subnet4.Text = ""
                subnet1.Enabled = False
                subnet2.Enabled = False
                subnet3.Enabled = False
                subnet4.Enabled = False
                gateway1.Text = ""
                gateway2.Text = ""
                gateway3.Text = ""
                gateway4.Text = ""
                gateway1.Enabled = False
                gateway2.Enabled = False
                gateway3.Enabled = False
                gateway4.Enabled = False
                write_button.Enabled = False
            Next

            ' Opened once for the whole scan and closed after it. If this bind throws, the outer
            ' Catch skips every address, and the grid stays empty.
            rcv_client = New UdpClient(60000)

            ' Find the relivant (checked) network interfaces and scan them
            For Each i In CheckedListBox2.CheckedIndices
                ' Each address gets its own Try, so an error or a receive timeout on one address
                ' only moves the scan on to the next.
                Try
                    ' Binding the sender to the checked address makes the broadcast leave through
                    ' that interface's network.
                    Dim snd_ep As New IPEndPoint(IPAddress.Parse(CheckedListBox2.Items.Item(i).ToString), 60000)    ' Local endpoint: the checked address of this machine
                    Dim dst_ep As New IPEndPoint(IPAddress.Parse("255.255.255.255"), 60001)                         ' Client destination endpoint

                    ' Set the client connection
                    snd_client = New UdpClient(snd_ep)
                    snd_client.EnableBroadcast = True                                                               ' Send broacast messages
                    ' A count of 0 sends an empty datagram. The request carries no payload, and
                    ' any reply is taken as an answer to it.
                    snd_client.Send(snd_data, 0, dst_ep)
                    ' Closing right after the send frees this socket before the replies are read
                    ' through rcv_client.
                    snd_client.Close()

                    rcv_client.Client.ReceiveTimeout = 100                                                          ' Set timeout
                    ' The loop has no exit test. It ends when Receive waits 100 ms without a
                    ' datagram and throws, and the Catch below then continues with the next
                    ' address.
                    Do                                                                                              ' Read the answers until none comes within the timeout
                        rcv_data = rcv_client.Receive(rcv_ep)                                                           ' Receive the answer of the device to our request

                        ' Drecypher the data
                        xor_key = &H2A
                        ' Unscrambles bytes 0 to 57 with a running XOR key that starts at 42 and
                        ' grows by 17 modulo 256, giving 42, 59, 76 and so on. write_button_Click
                        ' uses the same schedule, and since XOR undoes itself, the same loop both
                        ' scrambles and unscrambles.
                        For jjr As Integer = 0 To 57
                            rcv_data(jjr) = rcv_data(jjr) Xor xor_key
                            ' Assigning a value over 255 to a Byte throws, so the wrap is done by
                            ' hand. A key of 240 becomes 17 - 16 = 1, the same as (240 + 17) mod
                            ' 256, while 238 still grows to 255 through the Else branch.
                            If xor_key > 238 Then
                                xor_key = (17 - (256 - xor_key))
                            Else
                                xor_key = xor_key + 17
                            End If
                        Next

                        ' If data is from us (has a valid crc32 checksum)
                        If CRC32(rcv_data, 58) = 0 Then
                            ' Do we have this device already in the list ?
                            ffound = False

                            ' Replies that reach this point passed the CRC check. Bytes 0-3 are
                            ' the IP, 4-7 the subnet, 8-11 the gateway, 12-17 the MAC, 18-33 the
                            ' device name, 34-49 the firmware text, 50-53 the serial and 54-57 the
                            ' CRC. A device is known by the dotted IP from bytes 0 to 3, so a
                            ' second reply from the same IP, even one arriving on another
                            ' interface, is skipped.
                            For jj As Integer = 0 To devices_grid.Rows.Count - 1
                                If devices_grid.Rows(jj).Cells(1).Value = rcv_data(0) & "." & rcv_data(1) & "." & rcv_data(2) & "." & rcv_data(3) Then
                                    ffound = True
                                    Exit For
                                End If
                            Next

                            ' If not found the device already in the list
                            If ffound = False Then
                                ' Takes the first row whose IP cell is empty. If all 100 rows are
                                ' taken, no row matches and the reply is not shown.
                                For jj As Integer = 0 To devices_grid.Rows.Count - 1
                                    If devices_grid.Rows(jj).Cells(1).Value = "" Then
                                        For jji As Integer = 0 To 3
                                            ' Array row jj matches grid row jj. The cell click
                                            ' handler and write_button_Click rely on this to find
                                            ' a device's stored addresses.
                                            ipadr(jj, jji) = rcv_data(jji)
                                            subnet(jj, jji) = rcv_data(jji + 4)
                                            gateway(jj, jji) = rcv_data(jji + 8)
                                        Next

                                        ' Extract data from message and enter them into our array ipadr, subnet, gateway          
                                        devices_grid.Rows(jj).Cells(1).Value = rcv_data(0) & "." & rcv_data(1) & "." & rcv_data(2) & "." & rcv_data(3)
                                        ' Six bytes starting at offset 12, each written as two
                                        ' uppercase hex digits and joined with dashes.
                                        devices_grid.Rows(jj).Cells(2).Value = Format(rcv_data(12), "X2") & "-" & Format(rcv_data(13), "X2") & "-" & Format(rcv_data(14), "X2") & "-" & Format(rcv_data(15), "X2") & "-" & Format(rcv_data(16), "X2") & "-" & Format(rcv_data(17), "X2")
                                        devices_grid.Rows(jj).Cells(3).Value = ""
                                        For jji As Integer = 18 To 33
                                            ' Each of the 16 bytes becomes one character through
                                            ' Chr, padding included, so the name text always has
                                            ' 16 characters.
                                            devices_grid.Rows(jj).Cells(3).Value = devices_grid.Rows(jj).Cells(3).Value & Chr(rcv_data(jji))
                                        Next

                                        devices_grid.Rows(jj).Cells(4).Value = ""
                                        For jji As Integer = 34 To 49
                                            ' Same 16-character conversion for the firmware field
                                            ' at offsets 34 to 49.
                                            devices_grid.Rows(jj).Cells(4).Value = devices_grid.Rows(jj).Cells(4).Value & Chr(rcv_data(jji))
                                        Next

                                        b4 = rcv_data(50)
                                        b3 = rcv_data(51)
                                        b2 = rcv_data(52)
                                        b1 = rcv_data(53)

                                        ' Bytes 50 to 53 form a big-endian number. For example,
                                        ' bytes 0, 0, 1, 2 give 1 * 256 + 2 = 258.
                                        devices_grid.Rows(jj).Cells(5).Value = (b4 << 24) + (b3 << 16) + (b2 << 8) + b1
                                        devices_grid.Rows(jj).Cells(6).Value = "Go to website"
                                        ' Re-enabling the grid with full-row selection lets the
                                        ' user click a found device.
                                        devices_grid.Enabled = True
                                        devices_grid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                                        Exit For
                                    End If
                                Next
                            End If

                        End If
                    Loop
                Catch ex As Exception
                    ' This is also the normal exit of the receive loop after a timeout, when
                    ' snd_client has already been closed.
                    If snd_client IsNot Nothing Then snd_client.Close()
                End Try

            Next

        Catch ex As Exception
        End Try

        ' Frees port 60000, so the next scan can bind it again.
        If rcv_client IsNot Nothing Then rcv_client.Close()
    End Sub


    ''' <summary>
    ''' Copies the clicked row's stored addresses into the twelve edit boxes, or clears and disables
    ''' the boxes for an empty row. It then lets check_settings decide the Write button. Clicking
    ''' the action column of a filled row also opens that device's IP in the browser through the
    ''' shell.
    ''' </summary>
    Private Sub devices_grid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles devices_grid.CellClick

        Try

            ' A click on the header row gives RowIndex -1. Converting that to Byte throws, and the
            ' empty Catch ignores the click.
            selected_device = e.RowIndex        ' Store the selected row to a global integer variable to use it in the future
            ' A row holds a device exactly when its IP cell is non-empty. The scan uses the same
            ' test to find free rows.
            If devices_grid.Rows(e.RowIndex).Cells(1).Value <> "" Then
                ip_addr1.Enabled = True                                                                         ' Enable the ip_addr1 textbox
                ip_addr2.Enabled = True                                                                         ' Enable the ip_addr2 textbox
                ip_addr3.Enabled = True                                                                         ' Enable the ip_addr3 textbox
                ip_addr4.Enabled = True                                                                         ' Enable the ip_addr4 textbox
                ' Setting Text raises the TextChanged handlers, which can call check_settings
                ' before all twelve boxes are filled. The call at the end of this handler settles
                ' the final state.
                ip_addr1.Text = ipadr(e.RowIndex, 0)                                                            ' Provide an initial value to the textbox
                ip_addr2.Text = ipadr(e.RowIndex, 1)                                                            ' Provide an initial value to the textbox
                ip_addr3.Text = ipadr(e.RowIndex, 2)                                                            ' Provide an initial value to the textbox
                ip_addr4.Text = ipadr(e.RowIndex, 3)                                                            ' Provide an initial value to the textbox

                subnet1.Enabled = True                                                                          ' Enable the subnet address textbox
                subnet2.Enabled = True                                                                          ' Enable the subnet address textbox
                subnet3.Enabled = True                                                                          ' Enable the subnet address textbox
                subnet4.Enabled = True                                                                          ' Enable the subnet address textbox
                subnet1.Text = subnet(e.RowIndex, 0)                                                            ' Provide an initial value to the subnet address texbox
                subnet2.Text = subnet(e.RowIndex, 1)                                                            ' Provide an initial value to the subnet address textbox
                subnet3.Text = subnet(e.RowIndex, 2)                                                            ' Provide an initial value to the subnet address textbox
                subnet4.Text = subnet(e.RowIndex, 3)                                                            ' Provide an initial value to the subnet address textbox

                gateway1.Enabled = True                                                                           ' Enable the gateway address textbox
                gateway2.Enabled = True                                                                           ' Enable the gateway address textbox
                gateway3.Enabled = True                                                                           ' Enable the gateway address textbox
                gateway4.Enabled = True                                                                           ' Enable the gateway address textbox
                gateway1.Text = gateway(e.RowIndex, 0)                                                            ' Provide an initial value to the gateway address textbox
                gateway2.Text = gateway(e.RowIndex, 1)                                                            ' Provide an initial value to the gateway address textbox
                gateway3.Text = gateway(e.RowIndex, 2)                                                            ' Provide an initial value to the gateway address textbox
                gateway4.Text = gateway(e.RowIndex, 3)                                                            ' Provide an initial value to the gateway address textbox

                If e.ColumnIndex = 6 Then
                    CreateObject("Wscript.Shell").Run("http://" & devices_grid.Rows(e.RowIndex).Cells(1).Value)
                End If
            Else
                ip_addr1.Text = ""
                ip_addr2.Text = ""
                ip_addr3.Text = ""
                ip_addr4.Text = ""
                ip_addr1.Enabled = False
                ip_addr2.Enabled = False
                ip_addr3.Enabled = False
                ip_addr4.Enabled = False
                subnet1.Text = ""
                subnet2.Text = ""
                subnet3.Text = ""
                subnet4.Text = ""
                subnet1.Enabled = False
                subnet2.Enabled = False
                subnet3.Enabled = False
                subnet4.Enabled = False
                gateway1.Text = ""
                gateway2.Text = ""
                gateway3.Text = ""
                gateway4.Text = ""
                gateway1.Enabled = False
                gateway2.Enabled = False
                gateway3.Enabled = False
                gateway4.Enabled = False
                write_button.Enabled = False
                devices_grid.ClearSelection()

            End If

            ' For an empty row every box is empty, so Val gives 0 for each. The row's stored
            ' octets are zero as well, because the scan cleared them and nothing was filled in, so
            ' Write stays disabled.
            check_settings()

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Enables Write only when at least one of the twelve boxes differs from the stored octet for
    ''' the selected row. Val turns an empty box into 0. VB And evaluates all twelve comparisons
    ''' before deciding.
    ''' </summary>
    Private Sub check_settings()
        If Val(ip_addr1.Text) = ipadr(selected_device, 0) And
        Val(ip_addr2.Text) = ipadr(selected_device, 1) And
        Val(ip_addr3.Text) = ipadr(selected_device, 2) And
        Val(ip_addr4.Text) = ipadr(selected_device, 3) And
        Val(subnet1.Text) = subnet(selected_device, 0) And
        Val(subnet2.Text) = subnet(selected_device, 1) And
        Val(subnet3.Text) = subnet(selected_device, 2) And
        Val(subnet4.Text) = subnet(selected_device, 3) And
        Val(gateway1.Text) = gateway(selected_device, 0) And
        Val(gateway2.Text) = gateway(selected_device, 1) And
        Val(gateway3.Text) = gateway(selected_device, 2) And
        Val(gateway4.Text) = gateway(selected_device, 3) Then

            write_button.Enabled = False
        Else
            write_button.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Lets through backspace (code 8) and the digits 0 to 9 (codes 48 to 57). Marking any other
    ''' key as handled keeps it out of the box. The eleven KeyPress handlers below apply the same
    ''' filter to the other octet boxes.
    ''' </summary>
    Private Sub ip_addr1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ip_addr1.KeyPress
        If (Asc(e.KeyChar) <> 8) Then
            If (Asc(e.KeyChar) < 48) Or (Asc(e.KeyChar) > 57) Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub ip_addr2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ip_addr2.KeyPress
        If (Asc(e.KeyChar) <> 8) Then
            If (Asc(e.KeyChar) < 48) Or (Asc(e.KeyChar) > 57) Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub ip_addr3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ip_addr3.KeyPress
        If (Asc(e.KeyChar) <> 8) Then
            If (Asc(e.KeyChar) < 48) Or (Asc(e.KeyChar) > 57) Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub ip_addr4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ip_addr4.KeyPress
        If (Asc(e.KeyChar) <> 8) Then
            If (Asc(e.KeyChar) < 48) Or (Asc(e.KeyChar) > 57) Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same digit and backspace filter, applied to the first subnet box.
    ''' </summary>
    Private Sub subnet1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles subnet1.KeyPress
        If (Asc(e.KeyChar) <> 8) Then
            If (Asc(e.KeyChar) < 48) Or (Asc(e.KeyChar) > 57) Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub subnet2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles subnet2.KeyPress
        If (Asc(e.KeyChar) <> 8) Then
            If (Asc(e.KeyChar) < 48) Or (Asc(e.KeyChar) > 57) Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub subnet3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles subnet3.KeyPress
        If (Asc(e.KeyChar) <> 8) Then
            If (Asc(e.KeyChar) < 48) Or (Asc(e.KeyChar) > 57) Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub subnet4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles subnet4.KeyPress
        If (Asc(e.KeyChar) <> 8) Then
            If (Asc(e.KeyChar) < 48) Or (Asc(e.KeyChar) > 57) Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same digit and backspace filter, applied to the first gateway box.
    ''' </summary>
    Private Sub gateway1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles gateway1.KeyPress
        If (Asc(e.KeyChar) <> 8) Then
            If (Asc(e.KeyChar) < 48) Or (Asc(e.KeyChar) > 57) Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub gateway2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles gateway2.KeyPress
        If (Asc(e.KeyChar) <> 8) Then
            If (Asc(e.KeyChar) < 48) Or (Asc(e.KeyChar) > 57) Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub gateway3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles gateway3.KeyPress
        If (Asc(e.KeyChar) <> 8) Then
            If (Asc(e.KeyChar) < 48) Or (Asc(e.KeyChar) > 57) Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub gateway4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles gateway4.KeyPress
        If (Asc(e.KeyChar) <> 8) Then
            If (Asc(e.KeyChar) < 48) Or (Asc(e.KeyChar) > 57) Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Acts only while the selected row holds a device. An empty box or a value above 255, such as
    ''' "256", clears the box and disables Write. Otherwise check_settings compares all twelve boxes
    ''' with the stored addresses. The eleven TextChanged handlers below do the same for their own
    ''' box.
    ''' </summary>
    Private Sub ip_addr1_TextChanged(sender As Object, e As EventArgs) Handles ip_addr1.TextChanged
        If devices_grid.Rows.Item(selected_device).Cells(1).Value <> "" Then
            ' Val reads leading digits as a number, so "256" gives 256 and fails the range test.
            ' Clearing the box raises this handler again with empty text, which again leaves Write
            ' disabled.
            If sender.Text = "" Or Val(sender.Text) < 0 Or Val(sender.Text) > 255 Then
                sender.Text = ""
                write_button.Enabled = False
            Else
                check_settings()
            End If
        End If
    End Sub

    Private Sub ip_addr2_TextChanged(sender As Object, e As EventArgs) Handles ip_addr2.TextChanged
        If devices_grid.Rows.Item(selected_device).Cells(1).Value <> "" Then
            If sender.Text = "" Or Val(sender.Text) < 0 Or Val(sender.Text) > 255 Then
                sender.Text = ""
                write_button.Enabled = False
            Else
                check_settings()
            End If
        End If
    End Sub

    Private Sub ip_addr3_TextChanged(sender As Object, e As EventArgs) Handles ip_addr3.TextChanged
        If devices_grid.Rows.Item(selected_device).Cells(1).Value <> "" Then
            If sender.Text = "" Or Val(sender.Text) < 0 Or Val(sender.Text) > 255 Then
                sender.Text = ""
                write_button.Enabled = False
            Else
                check_settings()
            End If
        End If
    End Sub

    Private Sub ip_addr4_TextChanged(sender As Object, e As EventArgs) Handles ip_addr4.TextChanged
        If devices_grid.Rows.Item(selected_device).Cells(1).Value <> "" Then
            If sender.Text = "" Or Val(sender.Text) < 0 Or Val(sender.Text) > 255 Then
                sender.Text = ""
                write_button.Enabled = False
            Else
                check_settings()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same range check and comparison for the first subnet octet.
    ''' </summary>
    Private Sub subnet1_TextChanged(sender As Object, e As EventArgs) Handles subnet1.TextChanged
        If devices_grid.Rows.Item(selected_device).Cells(1).Value <> "" Then
            If sender.Text = "" Or Val(sender.Text) < 0 Or Val(sender.Text) > 255 Then
                sender.Text = ""
                write_button.Enabled = False
            Else
                check_settings()
            End If
        End If
    End Sub

    Private Sub subnet2_TextChanged(sender As Object, e As EventArgs) Handles subnet2.TextChanged
        If devices_grid.Rows.Item(selected_device).Cells(1).Value <> "" Then
            If sender.Text = "" Or Val(sender.Text) < 0 Or Val(sender.Text) > 255 Then
                sender.Text = ""
                write_button.Enabled = False
            Else
                check_settings()
            End If
        End If
    End Sub

    Private Sub subnet3_TextChanged(sender As Object, e As EventArgs) Handles subnet3.TextChanged
        If devices_grid.Rows.Item(selected_device).Cells(1).Value <> "" Then
            If sender.Text = "" Or Val(sender.Text) < 0 Or Val(sender.Text) > 255 Then
                sender.Text = ""
                write_button.Enabled = False
            Else
                check_settings()
            End If
        End If
    End Sub

    Private Sub subnet4_TextChanged(sender As Object, e As EventArgs) Handles subnet4.TextChanged
        If devices_grid.Rows.Item(selected_device).Cells(1).Value <> "" Then
            If sender.Text = "" Or Val(sender.Text) < 0 Or Val(sender.Text) > 255 Then
                sender.Text = ""
                write_button.Enabled = False
            Else
                check_settings()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same range check and comparison for the first gateway octet.
    ''' </summary>
    Private Sub gateway1_TextChanged(sender As Object, e As EventArgs) Handles gateway1.TextChanged
        If devices_grid.Rows.Item(selected_device).Cells(1).Value <> "" Then
            If sender.Text = "" Or Val(sender.Text) < 0 Or Val(sender.Text) > 255 Then
                sender.Text = ""
                write_button.Enabled = False
            Else
                check_settings()
            End If
        End If
    End Sub

    Private Sub gateway2_TextChanged(sender As Object, e As EventArgs) Handles gateway2.TextChanged
        If devices_grid.Rows.Item(selected_device).Cells(1).Value <> "" Then
            If sender.Text = "" Or Val(sender.Text) < 0 Or Val(sender.Text) > 255 Then
                sender.Text = ""
                write_button.Enabled = False
            Else
                check_settings()
            End If
        End If
    End Sub

    Private Sub gateway3_TextChanged(sender As Object, e As EventArgs) Handles gateway3.TextChanged
        If devices_grid.Rows.Item(selected_device).Cells(1).Value <> "" Then
            If sender.Text = "" Or Val(sender.Text) < 0 Or Val(sender.Text) > 255 Then
                sender.Text = ""
                write_button.Enabled = False
            Else
                check_settings()
            End If
        End If
    End Sub

    Private Sub gateway4_TextChanged(sender As Object, e As EventArgs) Handles gateway4.TextChanged
        If devices_grid.Rows.Item(selected_device).Cells(1).Value <> "" Then
            If sender.Text = "" Or Val(sender.Text) < 0 Or Val(sender.Text) > 255 Then
                sender.Text = ""
                write_button.Enabled = False
            Else
                check_settings()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a 20-byte request. It holds the selected device's current IP as the target, then the
    ''' new IP, subnet and gateway read from the boxes, then a big-endian CRC32 of those 16 bytes.
    ''' The request is scrambled with the same XOR schedule as the replies and broadcast from each
    ''' checked local address to port 60001.
    ''' </summary>
    Private Sub write_button_Click(sender As Object, e As EventArgs) Handles write_button.Click
        Dim xor_key As Byte                 ' Key of the XOR coding

        ' The stored address, not the edited one, tells the devices which of them should take the
        ' new settings.
        snd_data(0) = ipadr(selected_device, 0)
        snd_data(1) = ipadr(selected_device, 1)
        snd_data(2) = ipadr(selected_device, 2)
        snd_data(3) = ipadr(selected_device, 3)

        ' Val returns a Double. The TextChanged handlers keep each box within 0 to 255, so the
        ' conversion to Byte fits.
        snd_data(4) = Val(ip_addr1.Text)
        snd_data(5) = Val(ip_addr2.Text)
        snd_data(6) = Val(ip_addr3.Text)
        snd_data(7) = Val(ip_addr4.Text)

        snd_data(8) = Val(subnet1.Text)
        snd_data(9) = Val(subnet2.Text)
        snd_data(10) = Val(subnet3.Text)
        snd_data(11) = Val(subnet4.Text)

        snd_data(12) = Val(gateway1.Text)
        snd_data(13) = Val(gateway2.Text)
        snd_data(14) = Val(gateway3.Text)
        snd_data(15) = Val(gateway4.Text)

        ' The CRC covers only bytes 0 to 15 and is taken before scrambling.
        Dim crc As UInt32 = CRC32(snd_data, 16)

        ' Most significant byte first, so a CRC of &H12345678 is stored as 12, 34, 56, 78. This
        ' order makes a CRC over all 20 bytes come out zero, the same property the scan checks on
        ' replies.
        snd_data(16) = crc >> 24
        snd_data(17) = (crc >> 16) And &HFF
        snd_data(18) = (crc >> 8) And &HFF
        snd_data(19) = crc And &HFF

        ' code the data
        ' Encoding and decoding algorithm
        xor_key = &H2A
        ' Only the 20 bytes that are sent are scrambled. The key runs 42, 59, 76 and onward
        ' exactly as in scan_Click.
        For jjr As Integer = 0 To 19
            snd_data(jjr) = snd_data(jjr) Xor xor_key
            If xor_key > 238 Then
                xor_key = (17 - (256 - xor_key))
            Else
                xor_key = xor_key + 17
            End If
        Next

        ' A failure on one address is reported and the other addresses are still tried. The
        ' success message appears if at least one send worked.
        Dim sent As Boolean = False         ' Set when the data left through one of the interfaces
        For Each i In CheckedListBox2.CheckedIndices
            Try
                Dim snd_ep As New IPEndPoint(IPAddress.Parse(CheckedListBox2.Items.Item(i).ToString), 60000)    ' Local endpoint: the checked address of this machine
                Dim dst_ep As New IPEndPoint(IPAddress.Parse("255.255.255.255"), 60001)                         ' Client destination endpoint

                ' Set the client connection
                snd_client = New UdpClient(snd_ep)
                snd_client.EnableBroadcast = True                                                               ' Send broacast message
                ' Sends only the first 20 bytes of the shared buffer.
                snd_client.Send(snd_data, 20, dst_ep)
                snd_client.Close()
                sent = True
            Catch ex As Exception
                snd_client.Close()
                MsgBox("The new IP address could not be sent from " & CheckedListBox2.Items.Item(i).ToString & ":" + vbCrLf + ex.Message, MsgBoxStyle.MsgBoxSetForeground Or MsgBoxStyle.Critical)
            End Try
        Next
        ' The stored address arrays and the grid keep the old values. They change only after a new
        ' scan.
        If sent Then MsgBox("New IP address was sent to the device." + vbCrLf + "Please wait for the device to restart and then perform a new scan", MsgBoxStyle.MsgBoxSetForeground Or MsgBoxStyle.Information)

    End Sub

    ''' <summary>
    ''' Rebuilds the address list from scratch. Each IPv4 unicast address of each checked interface
    ''' is added already checked, and scanning is enabled only if at least one address was found.
    ''' Interfaces are matched to list entries by name, so interfaces sharing a name would all
    ''' contribute their addresses.
    ''' </summary>
    Private Sub CheckedListBox1_SelectedValueChanged(sender As Object, e As EventArgs) Handles CheckedListBox1.SelectedValueChanged
        Dim ii As Integer                               ' Loop counter
        Dim n As NetworkInterface                       ' Network interface enumerator
        Dim a As UnicastIPAddressInformation            ' IP Address enumerator

        ' Clean first
        For ii = CheckedListBox2.Items.Count - 1 To 0 Step -1
            ' Removing from the last index down keeps the remaining indexes valid while the loop
            ' runs.
            CheckedListBox2.Items.RemoveAt(ii)
        Next ii

        ' Turned back on below only when an IPv4 address is added.
        scan_button.Enabled = False

        Dim nics() As NetworkInterface = NetworkInterface.GetAllNetworkInterfaces
        For Each n In nics
            For Each k In CheckedListBox1.CheckedIndices()
                If CheckedListBox1.Items.Item(k).ToString = n.Name Then

                    ' IPv6 addresses are left out, because the requests are sent to an IPv4
                    ' broadcast address.
                    For Each a In n.GetIPProperties.UnicastAddresses
                        ' This is IP Protocol version 4 (IPv4)
                        If (a.Address.AddressFamily = Sockets.AddressFamily.InterNetwork) Then
                            ' The IPAddress object itself is stored. scan_Click and
                            ' write_button_Click parse its text back to bind their sending socket.
                            CheckedListBox2.Items.Add(a.Address, True)
                            scan_button.Enabled = True
                        End If
                    Next

                End If
            Next
        Next
    End Sub
End Class
