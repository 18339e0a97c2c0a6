''' <summary>
''' Drives Form1 as a user would, on a drawer registered the way USBProConfigure registers one,
''' each test in a clean registry.
''' </summary>
<Collection("Windows Forms")>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' The constructor deletes this whole tree, so each test sees only the drawers it registers
    ''' itself.
    ''' </summary>
    Const CashDrawerKey As String = "SOFTWARE\OLEforRetail\ServiceOPOS\CashDrawer"
    Private Form As Form1
    ''' <summary>
    ''' Collects the text of every message box that Answering dismisses during the test, so an empty
    ''' list proves that no box was shown.
    ''' </summary>
    Private Messages As New List(Of String)

    Public Sub New()
        ' With throwOnMissingSubKey set to False, a missing key is not an error. xUnit builds a
        ' new instance for each test, so the deletion runs before every test.
        Registry.LocalMachine.DeleteSubKeyTree(CashDrawerKey, False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The close runs through Answering in case closing shows a message box. It is skipped when
        ' Start was never called or the test already closed the form.
        If Form IsNot Nothing AndAlso Not Form.IsDisposed Then Answering(Sub() Form.Close())
    End Sub

    Private Shared Sub Register(ByVal Name As String, ByVal DeviceName As String)
        ' Creates a subkey named Name with the default value, Port, Description and DeviceName.
        ' The tests expect only the DeviceName "RENLAVIO Cashdrawer USBPro" to be picked, so the
        ' Lite and other names act as decoys.
        Using Key As RegistryKey = Registry.LocalMachine.CreateSubKey(CashDrawerKey & "\" & Name)
            Key.SetValue("", "APGUSBPro.OPOS.Cashdrawer.so")
            Key.SetValue("Port", "5")
            Key.SetValue("Description", "RENLAVIO Cashdrawer USBPro OPOS Driver")
            Key.SetValue("DeviceName", DeviceName)
        End Using
    End Sub

    ''' <summary>
    ''' Runs the action while answering every message box it shows, and keeps what each said.
    ''' </summary>
    Private Sub Answering(ByVal Action As Action)
        ' The Tick handler runs on the UI thread. A modal message box pumps messages, so ticks
        ' keep firing while Action is blocked on the box. End Using disposes the timer, which
        ' stops the ticks.
        Using Answer As New Timer With {.Interval = 50}
            AddHandler Answer.Tick, Sub()
                                        ' ToList takes a snapshot because closing a box changes
                                        ' Application.OpenForms while it is being walked.
                                        For Each Box As Form In Application.OpenForms.Cast(Of Form).ToList()
                                            ' The box is recognised by its type name, and its text
                                            ' is read from the non-public field msgbox_text. If
                                            ' the platform's message box form has no such field,
                                            ' GetField returns Nothing and the tick throws.
                                            If Box.GetType().Name = "MessageBoxForm" Then
                                                Messages.Add(CStr(Box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Box)))
                                                Box.Close()
                                            End If
                                        Next
                                    End Sub
            ' The timer is started before Action, so a box that Action shows synchronously is
            ' closed within about 50 ms and Action can return.
            Answer.Start()
            Action()
        End Using
    End Sub

    Private Sub Start()
        Form = New Form1()
        ' Showing the form raises its Load event, which may report that no drawer is registered.
        Answering(Sub() Form.Show())
    End Sub

    Private Sub Click(ByVal Button As Button)
        ' PerformClick runs the Click handler synchronously, so any box it shows is answered
        ' before Click returns.
        Answering(Sub() Button.PerformClick())
    End Sub

    Private Sub Check(ByVal Box As CheckBox, ByVal Value As Boolean)
        ' Setting Checked raises the box's change handler inside Answering.
        Answering(Sub() Box.Checked = Value)
    End Sub

    ''' <summary>
    ''' Brings the drawer to open, claimed and enabled in the order the form requires: Button1, then
    ''' Button2, then CheckBox1.
    ''' </summary>
    Private Sub StartEnabled()
        Register("ProDrawer", "RENLAVIO Cashdrawer USBPro")
        Start()
        Click(Form.Button1)
        Click(Form.Button2)
        Check(Form.CheckBox1, True)
    End Sub

    Private Function EnabledControls() As String()
        ' Lists enabled buttons and check boxes by name in sorted order, so "Button10" and
        ' "Button11" come before "Button2".
        Return Form.Controls.Cast(Of Control).Where(Function(C) (TypeOf C Is Button OrElse TypeOf C Is CheckBox) AndAlso C.Enabled).Select(Function(C) C.Name).OrderBy(Function(N) N).ToArray()
    End Function

    <Fact>
    Public Sub StartShowsTheRegisteredUSBProDeviceClosed()
        Register("LiteDrawer", "RENLAVIO Cashdrawer USBProLite")
        Register("ProDrawer", "RENLAVIO Cashdrawer USBPro")
        Register("OtherDrawer", "Another Drawer")
        ' This key has no values at all, so the device lookup must cope with a missing DeviceName.
        Registry.LocalMachine.CreateSubKey(CashDrawerKey & "\UnnamedDrawer").Close()
        Start()
        ' The name is compared in lower case, so the test does not depend on how the key name's
        ' case is reported.
        Assert.Equal("prodrawer", Form.TextBox1.Text.ToLowerInvariant())
        Assert.Equal({"Button1", "Button11"}, EnabledControls())
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub StartWithoutUSBProDeviceSaysSoAndTurnsEveryButtonOff()
        Register("LiteDrawer", "RENLAVIO Cashdrawer USBProLite")
        Start()
        ' Only the Lite drawer is registered, so Load shows exactly one box and leaves every
        ' button and check box disabled.
        Assert.Equal({"No RENLAVIO OPOS USB Cash Drawer devices registered"}, Messages)
        Assert.Equal("", Form.TextBox1.Text)
        Assert.Empty(EnabledControls())
    End Sub

    <Fact>
    Public Sub OpenClaimAndEnableTurnOnTheButtonsOfEachState()
        Register("ProDrawer", "RENLAVIO Cashdrawer USBPro")
        Start()
        Click(Form.Button1)
        Assert.Equal({"Button10", "Button11", "Button2", "Button6", "CheckBox1"}, EnabledControls())
        Click(Form.Button2)
        Assert.Equal({"Button10", "Button11", "Button6", "Button9", "CheckBox1"}, EnabledControls())
        Check(Form.CheckBox1, True)
        Assert.Equal({"Button10", "Button11", "Button3", "Button4", "Button5", "Button6", "Button7", "Button8", "Button9", "CheckBox1", "CheckBox2"}, EnabledControls())
        Check(Form.CheckBox1, False)
        Assert.Equal({"Button10", "Button11", "Button6", "Button9", "CheckBox1"}, EnabledControls())
        ' Unchecking CheckBox1 must really disable the device, not just change the buttons.
        Assert.False(Form.m_CashDrawer.DeviceEnabled)
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub EnableBeforeClaimIsRefusedAndUnchecked()
        Register("ProDrawer", "RENLAVIO Cashdrawer USBPro")
        Start()
        Click(Form.Button1)
        Check(Form.CheckBox1, True)
        Assert.False(Form.CheckBox1.Checked)
        Assert.Equal({"OPOS Error: Set DeviceEnabled(True) Property" & Environment.NewLine & "ResultCode = 103, ResultCodeExtended = 0"}, Messages)
    End Sub

    <Fact>
    Public Sub FailedMethodShowsItsReturnValueAndResultCodes()
        Register("ProDrawer", "RENLAVIO Cashdrawer USBPro")
        Start()
        ' The registration is removed after Load has filled TextBox1, so the Open call fails. The
        ' form must show the return value and both result codes, and then return to its starting
        ' buttons.
        Registry.LocalMachine.DeleteSubKeyTree(CashDrawerKey, False)
        Click(Form.Button1)
        Assert.Equal({"OPOS Error: Open Method" & Environment.NewLine & "Return Value = 109, ResultCode = 109, ResultCodeExtended = 0"}, Messages)
        Assert.Equal({"Button1", "Button11"}, EnabledControls())
    End Sub

    <Fact>
    Public Sub OpenDrawerThenWaitForDrawerCloseLogsOpenThenClosed()
        StartEnabled()
        Click(Form.Button3)
        Assert.True(Form.m_CashDrawer.DrawerOpened)
        Assert.Contains("Cash Drawer is Open", Form.TextBox2.Text)
        Click(Form.Button4)
        Assert.False(Form.m_CashDrawer.DrawerOpened)
        Assert.StartsWith("Status Update Event: Drawer Status", Form.TextBox2.Text)
        ' New log entries are put on top, so the later Closed entry appears before the earlier
        ' Open entry.
        Assert.True(Form.TextBox2.Text.IndexOf("Cash Drawer is Closed") < Form.TextBox2.Text.IndexOf("Cash Drawer is Open"))
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub PowerStatusEventsAreLogged()
        Register("ProDrawer", "RENLAVIO Cashdrawer USBPro")
        Start()
        Click(Form.Button1)
        Click(Form.Button2)
        ' PowerNotify is set while the device is still disabled, before enabling it.
        Form.m_CashDrawer.PowerNotify = 1
        Check(Form.CheckBox1, True)
        Assert.Contains("Cash Drawer is Online", Form.TextBox2.Text)
        ' Calls the service object's status update directly to raise a power event, with the code
        ' that the assertions expect to be logged as Offline.
        Form.m_CashDrawer.SOStatusUpdate(2004)
        Assert.StartsWith("Status Update Event: Drawer State", Form.TextBox2.Text)
        Assert.Contains("Cash Drawer is Offline", Form.TextBox2.Text)
    End Sub

    <Fact>
    Public Sub DirectIOLogsTheDeviceEvent()
        StartEnabled()
        Click(Form.Button5)
        Assert.StartsWith("Direct IO Event", Form.TextBox2.Text)
        Assert.Contains("EventNumber = 1, Command = , pData = 0", Form.TextBox2.Text)
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub PropertiesPutTheirBlockOnTopOfTheLog()
        StartEnabled()
        Click(Form.Button3)
        Click(Form.Button6)
        Dim Log As String = Form.TextBox2.Text
        Assert.StartsWith("OPOS Properties - Time stamp", Log)
        ' Properties are written one per line with CRLF, in this order.
        Assert.Contains("CapPowerReporting = OPOS_PR_STANDARD" & vbCrLf & "CapStatisticsReporting = True", Log)
        Assert.Contains("CheckHealthText = Internal HCheck: Successful", Log)
        Assert.Contains("Claimed = True" & vbCrLf & "DeviceEnabled = True" & vbCrLf & "DrawerOpened = True", Log)
        Assert.Contains("State = OPOS_S_IDLE", Log)
        Assert.Contains("DeviceName = RENLAVIO Cashdrawer USBPro", Log)
        Assert.True(Log.IndexOf("DeviceName =") < Log.IndexOf("Cash Drawer is Open"))
    End Sub

    <Fact>
    Public Sub RetrieveStatisticsSavesTheXmlAndShowsIt()
        StartEnabled()
        Click(Form.Button3)
        Click(Form.Button7)
        ' This is the same temp path that OPOSXMLView loads from.
        Dim Saved As String = IO.File.ReadAllText(IO.Path.GetTempPath & "OPOSStatisticsSample.xml")
        Dim Statistics = Xml.Linq.XDocument.Parse(Saved)
        Assert.Equal("1", Statistics.Descendants("Parameter").Single(Function(P) P.Element("Name").Value = "DrawerGoodOpenCount").Element("Value").Value)
        Dim View As Form = Application.OpenForms.Cast(Of Form).Single(Function(F) TypeOf F Is OPOSXMLView)
        ' The view's first control is assumed to be the text box that holds the file contents.
        Assert.Equal(Saved, View.Controls(0).Text)
        View.Close()
    End Sub

    <Fact>
    Public Sub CheckHealthAddsAScrollBarAfterSevenEntriesAndClearRemovesIt()
        StartEnabled()
        ' Six entries leave the log without scroll bars; the seventh entry adds a vertical one.
        For Entry As Integer = 1 To 6
            Click(Form.Button8)
        Next
        Assert.Equal(ScrollBars.None, Form.TextBox2.ScrollBars)
        Click(Form.Button8)
        Assert.Equal(ScrollBars.Vertical, Form.TextBox2.ScrollBars)
        Assert.StartsWith("CheckHealth = Internal HCheck: Successful", Form.TextBox2.Text)
        Click(Form.Button11)
        Assert.Equal("", Form.TextBox2.Text)
        Assert.Equal(ScrollBars.None, Form.TextBox2.ScrollBars)
    End Sub

    <Fact>
    Public Sub FrozenEventArrivesWhenFreezeEventsIsCleared()
        StartEnabled()
        ' While CheckBox2 holds events frozen, the open event is not logged. Clearing it delivers
        ' the held event.
        Check(Form.CheckBox2, True)
        Click(Form.Button3)
        Assert.Equal("", Form.TextBox2.Text)
        Check(Form.CheckBox2, False)
        Assert.Contains("Cash Drawer is Open", Form.TextBox2.Text)
    End Sub

    <Fact>
    Public Sub ReleaseLeavesTheDeviceOpenAndUnclaimed()
        StartEnabled()
        Click(Form.Button9)
        Assert.False(Form.m_CashDrawer.Claimed)
        Assert.True(Form.Button2.Enabled)
        Assert.False(Form.Button9.Enabled)
    End Sub

    <Fact>
    Public Sub CloseClearsTheLogAndTheState()
        StartEnabled()
        Click(Form.Button3)
        Click(Form.Button10)
        ' Checks the same CtlState value that ClosingTheFormClosesTheDevice expects after the
        ' device is closed.
        Assert.Equal(1, Form.m_CashDrawer.CtlState)
        Assert.Equal("", Form.TextBox2.Text)
        Assert.False(Form.CheckBox1.Checked)
        Assert.Equal({"Button1", "Button11"}, EnabledControls())
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub ClosingTheFormClosesTheDevice()
        StartEnabled()
        ' The drawer is kept in a local variable so that it can still be checked after the form is
        ' closed.
        Dim Drawer = Form.m_CashDrawer
        Answering(Sub() Form.Close())
        Assert.Equal(1, Drawer.CtlState)
    End Sub
End Class
