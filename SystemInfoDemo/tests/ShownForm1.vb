<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Form1 as Sub Main shows it, one for each test.
''' </summary>
Public MustInherit Class ShownForm1
    Implements IDisposable

    Protected ReadOnly Form As New Form1()

    Protected Sub New()
        Form.Show()
    End Sub

    Protected Function Control(Of T As Control)(ByVal name As String) As T
        Return CType(Form.Controls(name), T)
    End Function

    ''' <summary>
    ''' Switches Refresh Automatically off, picks the Information item, presses Start and returns
    ''' the rows of ResultsLst.
    ''' </summary>
    Protected Function Rows(ByVal item As String) As String()
        Control(Of CheckBox)("AutoRefreshCheck").Checked = False
        Dim combo As ComboBox = Control(Of ComboBox)("Combo1")
        combo.SelectedIndex = combo.FindStringExact(item)
        Control(Of Button)("Start").PerformClick()
        Return Control(Of ListBox)("ResultsLst").Items.Cast(Of String)().ToArray()
    End Function

    ''' <summary>
    ''' Starts a TCP listener of the test's own on 127.0.0.1 and gives its port.
    ''' </summary>
    Protected Shared Function Listen(ByRef port As Integer) As TcpListener
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        port = CType(listener.LocalEndpoint, IPEndPoint).Port
        Return listener
    End Function

    ''' <summary>
    ''' Lets the form's timers run for up to the given time, or until done says so.
    ''' </summary>
    Protected Shared Sub Pump(ByVal milliseconds As Integer, ByVal done As Func(Of Boolean))
        Dim until As Date = Now.AddMilliseconds(milliseconds)
        Do While Now < until AndAlso Not done()
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
    End Sub
End Class
