Imports AxSKSYSTEMINFOLib

''' <summary>
''' The wrapper's own calls, made on the AxSKSystemInfo control of a running Form1.
''' </summary>
Public Class ControlTests
    Inherits ShownForm1

    ''' <summary>
    ''' Looks the wrapper up by name on every access, so each call reaches the control hosted on
    ''' this test's own Form1.
    ''' </summary>
    Private ReadOnly Property Ax As AxSKSystemInfo
        Get
            Return Control(Of AxSKSystemInfo)("AxSKSystemInfo")
        End Get
    End Property

    <Fact>
    Public Sub BlackListKeepsEntriesInOrderAdded()
        Dim list As Object = Nothing
        ' A return of 0 means the call succeeded; the two entries differ in every field except the
        ' local address, including the last argument.
        Assert.Equal(0, Ax.TcpConnectionBlackListAdd("127.0.0.1", 1000, "127.0.0.2", 80, 0))
        Assert.Equal(0, Ax.TcpConnectionBlackListAdd("127.0.0.1", 1001, "127.0.0.3", 443, 1))
        Assert.Equal(0, Ax.TcpConnectionBlackListGetInfo(list))
        ' GetInfo fills the ByRef argument with a two-dimensional array of five fields per entry,
        ' in the order the entries were added.
        Assert.Equal(New Object(,) {{"127.0.0.1", 1000, "127.0.0.2", 80, 0}, {"127.0.0.1", 1001, "127.0.0.3", 443, 1}}, list)
        ' Deleting needs all five fields to match, and only that entry goes, leaving the second
        ' one as the sole row.
        Assert.Equal(0, Ax.TcpConnectionBlackListDel("127.0.0.1", 1000, "127.0.0.2", 80, 0))
        Ax.TcpConnectionBlackListGetInfo(list)
        Assert.Equal(New Object(,) {{"127.0.0.1", 1001, "127.0.0.3", 443, 1}}, list)
        ' Deleting an entry that is no longer there must give a nonzero result.
        Assert.NotEqual(0, Ax.TcpConnectionBlackListDel("127.0.0.1", 1000, "127.0.0.2", 80, 0))
    End Sub

    <Fact>
    Public Sub ResetEndsOwnConnection()
        Dim serverPort As Integer
        Dim listener As TcpListener = Listen(serverPort)
        Using client As New TcpClient("127.0.0.1", serverPort), server As Socket = listener.AcceptSocket()
            ' The client's system-chosen port, together with the server port, identifies this one
            ' connection to the control.
            Dim clientPort As Integer = CType(client.Client.LocalEndPoint, IPEndPoint).Port
            Assert.Equal(0, Ax.TcpConnectionReset("127.0.0.1", clientPort, "127.0.0.1", serverPort, 0))
            ' Once reset, a one-byte read on the accepted socket must fail with ConnectionReset
            ' rather than wait for data.
            Dim reset As SocketException = Assert.Throws(Of SocketException)(Function() server.Receive(New Byte(0) {}))
            Assert.Equal(SocketError.ConnectionReset, reset.SocketErrorCode)
            ' After the reset, the same connection can't be reset again, so the call must give a
            ' nonzero result.
            Assert.NotEqual(0, Ax.TcpConnectionReset("127.0.0.1", clientPort, "127.0.0.1", serverPort, 0))
        End Using
        listener.Stop()
    End Sub

    <Fact>
    Public Sub AboutBoxShowsTheControlsBox()
        Dim caption As String = Nothing
        ' AboutBox doesn't return while its dialog is open, so this timer is what closes it: every
        ' 300 ms it closes each open form other than the test's own and keeps the last caption it
        ' saw.
        Using closer As New Timer With {.Interval = 300}
            AddHandler closer.Tick, Sub()
                                        ' ToArray copies the forms first, because closing a form
                                        ' changes Application.OpenForms while it is being
                                        ' enumerated.
                                        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot Form).ToArray()
                                            caption = box.Text
                                            box.Close()
                                        Next
                                    End Sub
            closer.Start()
            Ax.AboutBox()
        End Using
        Assert.Equal("About SKSystemInfo", caption)
    End Sub

    <Fact>
    Public Sub WrapperWithoutHostThrows()
        Using wrapper As New AxSKSystemInfo()
            ' A wrapper that was never placed on a form has no control behind it, so even a method
            ' call must throw.
            Assert.Throws(Of AxSKSystemInfo.InvalidActiveXStateException)(Function() wrapper.GetTcpInfo(Nothing))
        End Using
    End Sub
End Class
