' Shows networking information from the AxSKSystemInfo control in a list box, one line per row of
' returned data. Form1_Load fills the combo box with ten ComboItem entries. PushStart then uses
' the ID of the selected entry to call one Get method, which fills varInformation, and reads the
' result as a two-dimensional array. The Start button runs PushStart once, and while auto refresh
' is checked Timer1 runs it on each tick and the Start button is disabled.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Single-threaded apartment is needed for Windows Forms and for hosting the ActiveX control.
    ''' </summary>
    <System.STAThread()> _
    Public Shared Sub Main()
        Application.Run(My.Forms.Form1)
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Adds combo items to data combo box
        Combo1.Items.Add(New ComboItem(0, "Address Translation Table Info"))
        Combo1.Items.Add(New ComboItem(1, "ICMP Info"))
        Combo1.Items.Add(New ComboItem(2, "Interfaces Table Info"))
        Combo1.Items.Add(New ComboItem(3, "IP Address Table Info"))
        Combo1.Items.Add(New ComboItem(4, "IP Info"))
        Combo1.Items.Add(New ComboItem(5, "IP Routing Table Info"))
        Combo1.Items.Add(New ComboItem(6, "TCP Connect Table Info"))
        Combo1.Items.Add(New ComboItem(7, "TCP Info"))
        Combo1.Items.Add(New ComboItem(8, "UDP Connect Table Info"))
        Combo1.Items.Add(New ComboItem(9, "UDP Info"))
        ' With ten items this sets index 10 - 4 = 6, so "TCP Connect Table Info" is selected by
        ' default.
        Combo1.SelectedIndex = Combo1.Items.Count - 4

    End Sub

    Private Sub Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Start.Click
        PushStart()
    End Sub
    Private Sub PushStart()

        'Clears list box before retrieving information
        ResultsLst.Items.Clear()

        Dim intUBound As Long
        Dim intLBound As Long
        Dim intUBoundDim2 As Long
        Dim intLBoundDim2 As Long
        Dim intCounter1 As Integer
        Dim intCounter2 As Integer
        Dim strTemp As String
        Dim varInformation As Object = Nothing

        'Retrieve information from SKSystemInfo based on combo box selection
        'and loads array
        Select Case CType(Combo1.SelectedItem, ComboItem).ID
            ' These IDs must match the ones given in Form1_Load. If no case matches,
            ' varInformation stays Nothing and the bound calls below throw.
            Case 0
                AxSKSystemInfo.GetAddressTranslationTableInfo(varInformation)
            Case 1
                AxSKSystemInfo.GetIcmpInfo(varInformation)
            Case 2
                AxSKSystemInfo.GetInterfacesTableInfo(varInformation)
            Case 3
                AxSKSystemInfo.GetIpAddressTableInfo(varInformation)
            Case 4
                AxSKSystemInfo.GetIpInfo(varInformation)
            Case 5
                AxSKSystemInfo.GetIpRoutingTableInfo(varInformation)
            Case 6
                AxSKSystemInfo.GetTcpConnectTableInfo(varInformation)
            Case 7
                AxSKSystemInfo.GetTcpInfo(varInformation)
            Case 8
                AxSKSystemInfo.GetUdpConnectTableInfo(varInformation)
            Case 9
                AxSKSystemInfo.GetUdpInfo(varInformation)
        End Select

        'Retrieves bounds of array
        intLBound = LBound(varInformation, 1)
        intUBound = UBound(varInformation, 1)
        ' Asking for dimension 2 throws unless the result has at least two dimensions.
        intLBoundDim2 = LBound(varInformation, 2)
        intUBoundDim2 = UBound(varInformation, 2)

        For intCounter1 = intLBound To intUBound
            strTemp = ""
            For intCounter2 = intLBoundDim2 To intUBoundDim2
                ' Each field gets five leading spaces, so a row holding "a" and "b" becomes "
                ' a     b".
                strTemp = strTemp & "     " & varInformation(intCounter1, intCounter2)
            Next intCounter2
            ResultsLst.Items.Add(strTemp)
        Next intCounter1

    End Sub

    'Code to handle refresh check box
    Private Sub AutoRefreshCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoRefreshCheck.CheckedChanged
        'Turns timer on if check box is checked
        Timer1.Enabled = AutoRefreshCheck.Checked

        'Turns start button enabled off if checked
        Start.Enabled = Not AutoRefreshCheck.Checked

    End Sub

    ''' <summary>
    ''' Each tick clears the list and fetches the data again.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        'If Timer event Fired then refresh
        PushStart()
    End Sub

End Class

''' <summary>
''' The combo box displays the text from ToString, while ID carries the value that PushStart uses to
''' choose a query.
''' </summary>
Public Class ComboItem
    Public ID As Integer
    Public Value As String

    Public Sub New(ByVal myID As Integer, ByVal myValue As String)
        ID = myID
        Value = myValue
    End Sub

    Public Overrides Function ToString() As String
        Return Value
    End Function
End Class
