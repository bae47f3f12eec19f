''' <summary>
''' Each Information item of Form1, read from this machine's own network stack.
''' </summary>
Public Class InformationTests
    Inherits ShownForm1

    <Fact>
    Public Sub TcpConnectTableShowsOwnListener()
        Dim port As Integer
        Dim listener As TcpListener = Listen(port)
        Assert.Contains("     127.0.0.1     " & port & "     0.0.0.0     0     Listen", Rows("TCP Connect Table Info"))
        listener.Stop()
    End Sub

    <Fact>
    Public Sub UdpConnectTableShowsOwnSocket()
        Using udp As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
            ' Binding to port 0 lets the system pick a free port, which is then read back for the
            ' match.
            Assert.Contains("     127.0.0.1     " & CType(udp.Client.LocalEndPoint, IPEndPoint).Port, Rows("UDP Connect Table Info"))
        End Using
    End Sub

    <Theory>
    <InlineData("IP Address Table Info", "     127.0.0.1     255.0.0.0     ")>
    <InlineData("Interfaces Table Info", "     lo     Loopback     ")>
    Public Sub LoopbackShows(ByVal item As String, ByVal part As String)
        ' One row must contain the part, so other interfaces and addresses don't matter.
        Assert.Contains(Rows(item), Function(row) row.Contains(part))
    End Sub

    <Theory>
    <InlineData("Address Translation Table Info", "arp")>
    <InlineData("IP Routing Table Info", "route")>
    Public Sub ListHoldsOneRowPerEntry(ByVal item As String, ByVal table As String)
        ' Each file has one header line before its entries, so a file of 4 lines must give 3 rows.
        Assert.Equal(File.ReadAllLines("/proc/net/" & table).Length - 1, Rows(item).Length)
    End Sub

    <Fact>
    Public Sub RoutingTableShowsOwnSubnets()
        Dim routes As String() = Rows("IP Routing Table Info")
        For Each address As UnicastIPAddressInformation In NetworkInterface.GetAllNetworkInterfaces().
                SelectMany(Function(i) i.GetIPProperties().UnicastAddresses).
                Where(Function(a) a.Address.AddressFamily = AddressFamily.InterNetwork AndAlso Not IPAddress.IsLoopback(a.Address))
            Dim subnet As New IPAddress(BitConverter.ToUInt32(address.Address.GetAddressBytes(), 0) And BitConverter.ToUInt32(address.IPv4Mask.GetAddressBytes(), 0))
            Assert.Contains(routes, Function(row) row.StartsWith("     " & subnet.ToString() & "     " & address.IPv4Mask.ToString() & "     "))
        Next
    End Sub

    <Theory>
    <InlineData("ICMP Info", "EchoRequestsReceived")>
    <InlineData("IP Info", "ReceivedPackets")>
    <InlineData("TCP Info", "ConnectionsInitiated")>
    <InlineData("UDP Info", "DatagramsSent")>
    Public Sub CounterMovesAfterOwnTraffic(ByVal item As String, ByVal counter As String)
        ' Every case makes the same ICMP, TCP and UDP traffic, so one body moves whichever counter
        ' is being tested.
        Dim before As Long = Counted(Rows(item), counter)
        Using ping As New Ping()
            ping.Send(IPAddress.Loopback)
        End Using
        Dim port As Integer
        Dim listener As TcpListener = Listen(port)
        Using client As New TcpClient("127.0.0.1", port), udp As New UdpClient()
            ' The datagram goes to the TCP listener's port, and it counts as sent whether or not
            ' anything receives it.
            udp.Send(New Byte() {1}, 1, "127.0.0.1", port)
        End Using
        listener.Stop()
        Assert.True(Counted(Rows(item), counter) > before)
    End Sub

    Private Shared Function Counted(ByVal rows As String(), ByVal counter As String) As Long
        ' The 10 skips the two five-space separators. In "     DatagramsSent     42", skipping 10
        ' + 13 characters leaves "42". Single throws unless exactly one row matches.
        Return CLng(rows.Single(Function(row) row.StartsWith("     " & counter & "     ")).Substring(10 + counter.Length))
    End Function

    <Fact>
    Public Sub RefreshAutomaticallyFillsTheListUntilSwitchedOff()
        Dim results As ListBox = Control(Of ListBox)("ResultsLst")
        ' Picking this item must refresh on its own: Start goes disabled and rows appear without a
        ' click.
        Control(Of ComboBox)("Combo1").SelectedIndex = 4
        Assert.False(Control(Of Button)("Start").Enabled)
        Pump(2500, Function() results.Items.Count > 0)
        Assert.NotEmpty(results.Items)
        Control(Of CheckBox)("AutoRefreshCheck").Checked = False
        Assert.True(Control(Of Button)("Start").Enabled)
        results.Items.Clear()
        ' With Refresh Automatically off, 2.5 seconds of timer ticks must add no rows to the
        ' cleared list.
        Pump(2500, Function() results.Items.Count > 0)
        Assert.Empty(results.Items)
    End Sub
End Class
