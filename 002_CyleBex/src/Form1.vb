' Drives one OPOS cash drawer control, m_CashDrawer, from a form whose buttons walk it through
' open, claim, enable, drawer operations, release and close. At load a registry scan of the
' CashDrawer service entries puts a logical device name into TextBox1. Each handler calls the
' control, reads ResultCode, and on a nonzero value reports through ProcessOPOSError and returns
' without changing the form state. The Claimed and DeviceEnabled fields mirror the device and feed
' UpdateState, which enables only the controls valid for the current step, so calls go Open,
' ClaimDevice, then enabling. Property dumps, health results and device events are prepended to
' TextBox2, so the newest entry is on top.
Imports Microsoft.Win32

Public Class Form1
#Region "Global Instance Variables and Initialization"
    ''' <summary>
    ''' Set from TextBox1 when Open is pressed, so a name the user typed over the registry choice is
    ''' the one used.
    ''' </summary>
    Dim LogicalDeviceName As String
    Dim CRLF As String
    ''' <summary>
    ''' Shared by all handlers and overwritten by each control call; ProcessOPOSError receives it as
    ''' a parameter rather than reading this field.
    ''' </summary>
    Dim ReturnValue As Integer
    Dim ResultCode As Integer
    ''' <summary>
    ''' Number of entries prepended to TextBox2 since the last clear; above 6 the vertical scrollbar
    ''' is turned on. Only Button11 resets it.
    ''' </summary>
    Dim TextCount As Integer
    ''' <summary>
    ''' The form's copy of the claim state; UpdateState reads it to decide whether Claim or Release
    ''' is offered.
    ''' </summary>
    Dim Claimed As Boolean
    ''' <summary>
    ''' The form's copy of the enabled state. Besides UpdateState, the CheckBox1 handler checks it
    ''' so that unchecking done by code makes no device call.
    ''' </summary>
    Dim DeviceEnabled As Boolean

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Initialize()
    End Sub

    ''' <summary>
    ''' When no device entry is found, state 0 disables every button and the method returns before
    ''' the remaining fields are set, leaving the form with nothing to do.
    ''' </summary>
    Private Sub Initialize()
        LogicalDeviceName = ""
        TextBox1.Text = ""

        ' assign a registered logical device name to textbox
        If AssignDevices() = False Then
            MessageBox.Show("No RENLAVIO OPOS USB Cash Drawer devices registered", "RENLAVIO OPOS USB PL Sample", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            UpdateState(0) ' reset
            Exit Sub
        End If

        Claimed = False
        DeviceEnabled = False
        CRLF = vbCrLf
        UpdateState(1) ' closed
        TextCount = 0
    End Sub
#End Region

#Region "OPOS Control Calls"
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Whatever TextBox1 holds at click time is passed to Open, whether filled by AssignDevices
        ' or edited by hand.
        LogicalDeviceName = TextBox1.Text
        ReturnValue = m_CashDrawer.Open(LogicalDeviceName)
        ResultCode = m_CashDrawer.ResultCode
        If ResultCode <> 0 Then
            ProcessOPOSError("Open Method", ReturnValue)
            Exit Sub
        End If
        ' Unchecking CheckBox1 raises its handler, which skips the device because DeviceEnabled is
        ' already False after a close or at start; unchecking CheckBox2 sets FreezeEvents False on
        ' the newly opened device if it was checked.
        CheckBox1.Checked = False : Claimed = False : DeviceEnabled = False : CheckBox2.Checked = False
        UpdateState(2) ' open not claimed
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The argument is the claim timeout in milliseconds. On failure Claimed stays False and
        ' the form stays in state 2.
        ReturnValue = m_CashDrawer.ClaimDevice(1000)
        ResultCode = m_CashDrawer.ResultCode
        If ResultCode <> 0 Then
            ProcessOPOSError("ClaimDevice Method", ReturnValue)
            Exit Sub
        End If
        Claimed = True
        UpdateState(3) ' open claimed
    End Sub

    ''' <summary>
    ''' Setting CheckBox1.Checked from code inside this handler raises it again; the re-entry takes
    ''' the Else branch, where the DeviceEnabled guard keeps it from touching the device.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked Then
            m_CashDrawer.DeviceEnabled = True
            ResultCode = m_CashDrawer.ResultCode
            If ResultCode <> 0 Then
                CheckBox1.Checked = False : DeviceEnabled = False
                ProcessOPOSError("Set DeviceEnabled(True) Property", -1)
                Exit Sub
            End If
            DeviceEnabled = True
            UpdateState(4) ' enabled
        Else
            ' Without this guard, every programmatic uncheck after Open, Release, Close or a
            ' failed enable would send DeviceEnabled = False to the control.
            If DeviceEnabled Then
                m_CashDrawer.DeviceEnabled = False
                ResultCode = m_CashDrawer.ResultCode
                If ResultCode <> 0 Then
                    CheckBox1.Checked = False : DeviceEnabled = False
                    ProcessOPOSError("Set DeviceEnabled(False) Property", -1)
                    Exit Sub
                End If
                DeviceEnabled = False
                UpdateState(3) ' open claimed
            End If
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The form state does not change here; the drawer opening and closing arrive later as
        ' StatusUpdateEvent values 1 and 0.
        ReturnValue = m_CashDrawer.OpenDrawer
        ResultCode = m_CashDrawer.ResultCode
        If ResultCode <> 0 Then
            ProcessOPOSError("OpenDrawer Method", ReturnValue)
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim BeepTimeout As Integer
        Dim BeepFrequency As Integer
        Dim BeepDuration As Integer
        Dim BeepDelay As Integer

        BeepTimeout = 2500
        BeepFrequency = 500
        BeepDuration = 100
        BeepDelay = 1000

        ' With these values the drawer beeps at 500 Hz once it has stayed open 2500 ms, with 100
        ' ms tones 1000 ms apart. The call does not return until the drawer is closed.
        ReturnValue = m_CashDrawer.WaitForDrawerClose(BeepTimeout, BeepFrequency, BeepDuration, BeepDelay)
        ResultCode = m_CashDrawer.ResultCode
        If ResultCode <> 0 Then
            ProcessOPOSError("WaitForDrawerClose Method", ReturnValue)
            Exit Sub
        End If

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        'this is only an OPOS DirectIO example since no actual functionality is implemented for the cash drawer
        Dim Command As Integer
        Dim Data As Integer
        Dim Obj As String
        ' Command 1 with Data set to Nothing, which for an Integer is 0, and an empty string as
        ' the third argument.
        Command = 1
        Data = Nothing
        Obj = ""

        ReturnValue = m_CashDrawer.DirectIO(Command, Data, Obj)
        ResultCode = m_CashDrawer.ResultCode
        If ResultCode <> 0 Then
            ProcessOPOSError("DirectIO Method", ReturnValue)
        End If

    End Sub

    ''' <summary>
    ''' Builds a snapshot of capability, state, version and device-information properties under a
    ''' time stamp, then appends the earlier TextBox2 text below it. Unlike the event handlers it
    ''' does not increment TextCount.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim boValue As Boolean
        Dim intValue As Integer
        Dim StateValue As Integer
        Dim myString As String
        Dim TimeOfDay As String
        Dim TimeStampText As String
        Dim PreviousText As String
        ' 24-hour clock, so a click at 3:05:09 PM shows "Time stamp [ 15:05:09 ]".
        TimeOfDay = Format(Now(), "HH:mm:ss") ' Formatted time
        TimeStampText = "Time stamp [ " & TimeOfDay & " ]"
        PreviousText = TextBox2.Text

        myString = "OPOS Properties - " & TimeStampText
        TextBox2.Text = myString
        TextBox2.Text &= CRLF & CRLF

        ' capability properties
        boValue = m_CashDrawer.CapCompareFirmwareVersion
        If boValue Then
            myString = "CapCompareFirmwareVersion = True"
        Else
            myString = "CapCompareFirmwareVersion = False"
        End If
        myString &= CRLF
        TextBox2.Text &= myString

        intValue = m_CashDrawer.CapPowerReporting
        Select Case intValue
            Case 0
                myString = "CapPowerReporting = OPOS_PR_NONE"
            Case 1
                myString = "CapPowerReporting = OPOS_PR_STANDARD"
            Case 2
                myString = "CapPowerReporting = OPOS_PR_ADVANCED"
        End Select
        myString &= CRLF
        TextBox2.Text &= myString

        boValue = m_CashDrawer.CapStatisticsReporting
        If boValue Then
            myString = "CapStatisticsReporting = True"
        Else
            myString = "CapStatisticsReporting = False"
        End If
        myString &= CRLF
        TextBox2.Text &= myString

        boValue = m_CashDrawer.CapStatus
        If boValue Then
            myString = "CapStatus = True"
        Else
            myString = "CapStatus = False"
        End If
        myString &= CRLF
        TextBox2.Text &= myString

        boValue = m_CashDrawer.CapStatusMultiDrawerDetect
        If boValue Then
            myString = "CapStatusMultiDrawerDetect = True"
        Else
            myString = "CapStatusMultiDrawerDetect = False"
        End If
        myString &= CRLF
        TextBox2.Text &= myString

        boValue = m_CashDrawer.CapUpdateFirmware
        If boValue Then
            myString = "CapUpdateFirmware = True"
        Else
            myString = "CapUpdateFirmware = False"
        End If
        myString &= CRLF
        TextBox2.Text &= myString

        boValue = m_CashDrawer.CapUpdateStatistics
        If boValue Then
            myString = "CapUpdateStatistics = True"
        Else
            myString = "CapUpdateStatistics = False"
        End If
        myString &= CRLF
        TextBox2.Text &= myString

        ' The CheckHealth return value is not checked here; only CheckHealthText is shown.
        m_CashDrawer.CheckHealth(1)
        myString = m_CashDrawer.CheckHealthText
        myString = "CheckHealthText = " & myString
        myString &= CRLF
        TextBox2.Text &= myString

        boValue = m_CashDrawer.Claimed
        If boValue Then
            myString = "Claimed = True"
        Else
            myString = "Claimed = False"
        End If
        myString &= CRLF
        TextBox2.Text &= myString

        boValue = m_CashDrawer.DeviceEnabled
        If boValue Then
            myString = "DeviceEnabled = True"
        Else
            myString = "DeviceEnabled = False"
        End If
        myString &= CRLF
        TextBox2.Text &= myString

        ' CtlState is read once and used twice: to gate the DrawerOpened read below and to print
        ' the State line further down.
        StateValue = m_CashDrawer.CtlState
        If DeviceEnabled Then ' drawer state is only read while the device is enabled
            ' For example, with the form's DeviceEnabled True and CtlState 2 the DrawerOpened
            ' property is read; with CtlState 3 it is reported Unknown without a read.
            Select Case StateValue
                Case 2 ' OPOS_S_IDLE
                    boValue = m_CashDrawer.DrawerOpened
                    If m_CashDrawer.ResultCode <> 0 Then
                        ' -1 tells ProcessOPOSError this was a property read, so no return value
                        ' is printed.
                        ProcessOPOSError("DrawerOpened Property", -1)
                        myString = "DrawerOpened = Unknown"
                    ElseIf boValue = False Then
                        myString = "DrawerOpened = False"
                    ElseIf boValue = True Then
                        myString = "DrawerOpened = True"
                    End If
                Case Else ' OPOS_S_BUSY or OPOS_S_ERROR
                    myString = "DrawerOpened = Unknown"
            End Select
        Else
            ' device not enabled, report the drawer as closed
            myString = "DrawerOpened = False"
        End If
        myString &= CRLF
        TextBox2.Text &= myString

        boValue = m_CashDrawer.FreezeEvents
        If boValue Then
            myString = "FreezeEvents = True"
        Else
            myString = "FreezeEvents = False"
        End If
        myString &= CRLF
        TextBox2.Text &= myString

        intValue = m_CashDrawer.PowerNotify
        Select Case intValue
            Case 0
                myString = "PowerNotify = OPOS_PN_DISABLED"
            Case 1
                myString = "PowerNotify = OPOS_PN_ENABLED"
        End Select
        myString &= CRLF
        TextBox2.Text &= myString

        ' PowerState values 2000 to 2004 are shown by their OPOS constant names.
        intValue = m_CashDrawer.PowerState
        Select Case intValue
            Case 2000
                myString = "PowerState = OPOS_PS_UNKNOWN"
            Case 2001
                myString = "PowerState = OPOS_PS_ONLINE"
            Case 2002
                myString = "PowerState = OPOS_PS_OFF"
            Case 2003
                myString = "PowerState = OPOS_PS_OFFLINE"
            Case 2004
                myString = "PowerState = OPOS_PS_OFF_OFFLINE"
        End Select
        myString &= CRLF
        TextBox2.Text &= myString

        Select Case StateValue
            Case 1
                myString = "State = OPOS_S_CLOSED"
            Case 2
                myString = "State = OPOS_S_IDLE"
            Case 3
                myString = "State = OPOS_S_BUSY"
            Case 4
                myString = "State = OPOS_S_ERROR"
        End Select
        myString &= CRLF
        TextBox2.Text &= myString

        myString = m_CashDrawer.ControlObjectDescription
        myString = "ControlObjectDescription = " & myString
        myString &= CRLF
        TextBox2.Text &= myString

        intValue = m_CashDrawer.ControlObjectVersion
        myString = "ControlObjectVersion = " & intValue.ToString
        myString &= CRLF
        TextBox2.Text &= myString

        myString = m_CashDrawer.ServiceObjectDescription
        myString = "ServiceObjectDescription = " & myString
        myString &= CRLF
        TextBox2.Text &= myString

        intValue = m_CashDrawer.ServiceObjectVersion
        myString = "ServiceObjectVersion = " & intValue.ToString
        myString &= CRLF
        TextBox2.Text &= myString

        ' device specific information properties
        myString = m_CashDrawer.DeviceDescription
        myString = "DeviceDescription = " & myString
        myString &= CRLF
        TextBox2.Text &= myString

        ' DeviceName is the last line and gets no CRLF of its own; the two CRLFs that follow end
        ' it and leave a blank line before the older text.
        myString = m_CashDrawer.DeviceName
        myString = "DeviceName = " & myString
        TextBox2.Text &= myString

        TextBox2.Text &= CRLF
        TextBox2.Text &= CRLF
        TextBox2.Text &= PreviousText

        ' resolve expanding textbox issue
        TextBox2.ScrollBars = ScrollBars.Vertical
        TextBox2.Update()

    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim Statistics As String
        Dim StatFile As String

        Statistics = ""
        ' GetTempPath returns a path ending in a separator, so plain concatenation yields a valid
        ' file path.
        StatFile = System.IO.Path.GetTempPath & "OPOSStatisticsSample.xml"

        ' Statistics goes in empty, which under UnifiedPOS asks for every statistic, and comes
        ' back holding the XML text.
        ReturnValue = m_CashDrawer.RetrieveStatistics(Statistics)
        ResultCode = m_CashDrawer.ResultCode
        If ResultCode <> 0 Then
            ProcessOPOSError("RetrieveStatistics Method", ReturnValue)
            Exit Sub
        End If

        ' delete file if exists
        If Dir(StatFile) <> "" Then Kill(StatFile)
        ' save file
        FileOpen(1, StatFile, OpenMode.Binary, OpenAccess.Write) : FilePut(1, Statistics) : FileClose(1)
        ' show the xml statistics data
        OPOSXMLView.Show()

    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim PreviousText As String
        Dim myString As String
        ' Health text is shown only when the check succeeds, prepended above earlier output.
        ReturnValue = m_CashDrawer.CheckHealth(1)
        ResultCode = m_CashDrawer.ResultCode
        If ResultCode <> 0 Then
            ProcessOPOSError("CheckHealth Method", ReturnValue)
            Exit Sub
        End If

        PreviousText = TextBox2.Text
        myString = "CheckHealth = " & m_CashDrawer.CheckHealthText
        TextBox2.Text = myString
        TextBox2.Text &= CRLF
        TextBox2.Text &= CRLF
        TextBox2.Text &= PreviousText

        ' Counts this entry toward the scrollbar threshold; for example, the seventh entry since a
        ' clear brings TextCount to 7 and turns on the vertical scrollbar.
        TextCount += 1
        If TextCount > 6 Then
            ' resolve expanding textbox issue
            TextBox2.ScrollBars = ScrollBars.Vertical
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Mirrors CheckBox2 into FreezeEvents. On a failed set, unchecking the box raises this handler
    ''' again, which then sends FreezeEvents = False to the control.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked Then
            m_CashDrawer.FreezeEvents = True
            ResultCode = m_CashDrawer.ResultCode
            If ResultCode <> 0 Then
                CheckBox2.Checked = False
                ProcessOPOSError("Set FreezeEvents(True) Property", -1)
                Exit Sub
            End If
        Else
            m_CashDrawer.FreezeEvents = False
            ResultCode = m_CashDrawer.ResultCode
            If ResultCode <> 0 Then
                CheckBox2.Checked = False
                ProcessOPOSError("Set FreezeEvents(False) Property", -1)
                Exit Sub
            End If
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ' On failure Claimed and the checkboxes are left as they were.
        ReturnValue = m_CashDrawer.ReleaseDevice
        ResultCode = m_CashDrawer.ResultCode
        If ResultCode <> 0 Then
            ProcessOPOSError("ReleaseDevice Method", ReturnValue)
            Exit Sub
        End If
        ' Release also disables the device. DeviceEnabled is cleared first, so unchecking CheckBox1
        ' does not touch the device.
        Claimed = False : DeviceEnabled = False : CheckBox1.Checked = False
        ' With Claimed now False, state 3 offers Claim again and hides Release and the drawer
        ' operation buttons.
        UpdateState(3)
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        ' CheckBox2 is unchecked while the device is still open, as its CheckedChanged event sets
        ' FreezeEvents on the device.
        CheckBox2.Checked = False
        ' The Close result is stored but not checked; the form returns to state 1 whatever it was.
        ReturnValue = m_CashDrawer.Close
        Claimed = False : DeviceEnabled = False
        CheckBox1.Checked = False
        ' Clearing TextBox2 does not reset TextCount or the scrollbar; only Button11 does that.
        TextBox2.Text = ""
        UpdateState(1)
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        ' Resets the output area and the scrollbar count together, so the threshold of 6 counts
        ' again from zero.
        TextBox2.Text = ""
        TextCount = 0
        TextBox2.ScrollBars = ScrollBars.None
    End Sub
#End Region

#Region "OPOS Events"
    ''' <summary>
    ''' Prepends a time-stamped power-state entry to TextBox2, the newest above the rest, then
    ''' repaints the box at once with Update.
    ''' </summary>
    Private Sub ProcessDeviceState(ByVal State As Integer)
        Dim TimeOfDay As String
        Dim TimeStampText As String
        Dim PreviousText As String

        TimeOfDay = Format(Now(), "HH:mm:ss") ' Formatted time
        TimeStampText = "Time stamp [ " & TimeOfDay & " ]"
        PreviousText = TextBox2.Text

        Dim myString As String
        myString = "Status Update Event: Drawer State - " & TimeStampText
        TextBox2.Text = myString
        TextBox2.Text &= CRLF

        ' Only 2001 and 2004 are passed in by the StatusUpdateEvent handler, so these two cases
        ' cover every call made here.
        Select Case State
            Case 2001
                myString = "Cash Drawer is Online"
            Case 2004
                myString = "Cash Drawer is Offline"
        End Select
        TextBox2.Text &= myString

        TextBox2.Text &= CRLF
        TextBox2.Text &= CRLF
        TextBox2.Text &= PreviousText

        TextCount += 1
        If TextCount > 6 Then
            ' resolve expanding textbox issue
            TextBox2.ScrollBars = ScrollBars.Vertical
        End If
        TextBox2.Update()
    End Sub

    ''' <summary>
    ''' Same layout as ProcessDeviceState, for drawer status values 0 (closed) and 1 (open).
    ''' </summary>
    Private Sub ProcessDrawerStatus(ByVal Status As Integer)
        Dim TimeOfDay As String
        Dim TimeStampText As String
        Dim PreviousText As String

        TimeOfDay = Format(Now(), "HH:mm:ss") ' Formatted time
        TimeStampText = "Time stamp [ " & TimeOfDay & " ]"
        PreviousText = TextBox2.Text

        Dim myString As String
        myString = "Status Update Event: Drawer Status - " & TimeStampText
        TextBox2.Text = myString
        TextBox2.Text &= CRLF

        Select Case Status
            Case 0
                myString = "Cash Drawer is Closed"
            Case 1
                myString = "Cash Drawer is Open"
        End Select
        TextBox2.Text &= myString

        TextBox2.Text &= CRLF
        TextBox2.Text &= CRLF
        TextBox2.Text &= PreviousText

        TextCount += 1
        If TextCount > 6 Then
            ' resolve expanding textbox issue
            TextBox2.ScrollBars = ScrollBars.Vertical
        End If
        TextBox2.Update()
    End Sub

    ''' <summary>
    ''' Logs a DirectIO event from the control as a time-stamped entry at the top of TextBox2.
    ''' </summary>
    Private Sub m_CashDrawer_DirectIOEvent(ByVal sender As Object, ByVal e As AxOposCashDrawer_CCO._IOPOSCashDrawerEvents_DirectIOEventEvent) Handles m_CashDrawer.DirectIOEvent
        Dim TimeOfDay As String
        Dim TimeStampText As String
        Dim PreviousText As String

        TimeOfDay = Format(Now(), "HH:mm:ss") ' Formatted time
        TimeStampText = "Time stamp [ " & TimeOfDay & " ]"
        PreviousText = TextBox2.Text

        Dim myString As String
        myString = "Direct IO Event - " & TimeStampText
        TextBox2.Text = myString
        TextBox2.Text &= CRLF

        ' Prints the event's eventNumber, pString and pData in that order, with the labels written
        ' in the string.
        myString = "EventNumber = " & e.eventNumber.ToString & ", Command = " & e.pString.ToString & ", pData = " & e.pData.ToString
        TextBox2.Text &= myString

        TextBox2.Text &= CRLF
        TextBox2.Text &= CRLF
        TextBox2.Text &= PreviousText

        TextCount += 1
        If TextCount > 6 Then
            ' resolve expanding textbox issue
            TextBox2.ScrollBars = ScrollBars.Vertical
        End If
        TextBox2.Update()
    End Sub

    ''' <summary>
    ''' Routes each status update by value: 0 and 1 go to ProcessDrawerStatus, 2001 and 2004 to
    ''' ProcessDeviceState, and any other value is ignored.
    ''' </summary>
    Private Sub m_CashDrawer_StatusUpdateEvent(ByVal sender As Object, ByVal e As AxOposCashDrawer_CCO._IOPOSCashDrawerEvents_StatusUpdateEventEvent) Handles m_CashDrawer.StatusUpdateEvent
        Dim Data As Integer
        Data = e.data

        Select Case Data
            Case 0 ' closed
                ProcessDrawerStatus(0)
            Case 1 ' open
                ProcessDrawerStatus(1)
            Case 2001 ' OPOS_SUE_POWER_ONLINE
                ProcessDeviceState(2001)
            Case 2004 ' OPOS_SUE_POWER_OFF_OFFLINE
                ProcessDeviceState(2004)
        End Select

    End Sub
#End Region

#Region "OPOS Error Processing"
    ''' <summary>
    ''' Shows the failing call with the control's current ResultCode and ResultCodeExtended in a
    ''' message box. A ReturnValue of -1 marks a property set or read, which has no return value to
    ''' show.
    ''' </summary>
    Private Sub ProcessOPOSError(ByVal Method As String, ByVal ReturnValue As Integer)
        Dim myString As String
        ' A local that hides the form field of the same name; the value is read fresh from the
        ' control below.
        Dim ResultCode As Integer
        Dim ResultCodeExtended As Integer

        ResultCode = m_CashDrawer.ResultCode
        ResultCodeExtended = m_CashDrawer.ResultCodeExtended

        If ReturnValue = -1 Then ' property failure, no return value
            myString = "OPOS Error: " & Method & System.Environment.NewLine & _
            "ResultCode = " & ResultCode & ", ResultCodeExtended = " & ResultCodeExtended
        Else ' method failure
            myString = "OPOS Error: " & Method & System.Environment.NewLine & _
            "Return Value = " & ReturnValue & ", ResultCode = " & ResultCode & ", ResultCodeExtended = " & ResultCodeExtended
        End If

        MsgBox(myString, , "RENLAVIO OPOS USB Sample")

    End Sub
#End Region

#Region "General Helper Routines"
    ''' <summary>
    ''' Scans the registered cash drawer service entries and puts into TextBox1 the key name whose
    ''' DeviceName value passes the substring test. Every match overwrites the text box, so when
    ''' several entries match, the last one in key order wins. Returns whether any entry matched.
    ''' </summary>
    Private Function AssignDevices() As Boolean
        Dim KeyList(0 To 128) As String
        Dim Key As RegistryKey
        Dim BaseKey As String
        Dim NumberOfKeys As Integer
        Dim DeviceFound As Boolean
        Dim Index As Integer
        Dim RegName As String

        DeviceFound = False

        ' Blanks the first 128 slots, the most RetrieveRegistrySubKeys will fill.
        For Index = 0 To 127
            KeyList(Index) = ""
        Next

        NumberOfKeys = RetrieveRegistrySubKeys(KeyList)
        BaseKey = "DeviceName"
        For Index = 0 To NumberOfKeys - 1
            Key = Registry.LocalMachine.OpenSubKey("SOFTWARE\\OLEforRetail\\ServiceOPOS\\CashDrawer\\" & KeyList(Index))
            ' A missing DeviceName value yields the empty default, which fails the test below.
            RegName = CStr(Key.GetValue(BaseKey, ""))
            ' The name must contain the longer marker's shorter prefix but not the longer marker
            ' itself, so an entry whose DeviceName contains both is skipped.
            If RegName.Contains("USBProLite") = False And RegName.Contains("USBPro") = True Then
                TextBox1.Text = KeyList(Index)
                DeviceFound = True
            End If
            Key.Close()
        Next

        AssignDevices = DeviceFound

    End Function

    ''' <summary>
    ''' Copies the subkey names under the CashDrawer service key into KeyList and returns how many
    ''' were copied. It returns 0 when the key does not exist, so AssignDevices then reports no
    ''' devices.
    ''' </summary>
    Private Function RetrieveRegistrySubKeys(ByRef KeyList() As String) As Integer
        Dim BaseKey As RegistryKey
        Dim SubKeys() As String
        Dim KeyCount As Integer

        KeyCount = 0
        BaseKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\OLEforRetail\\ServiceOPOS\\CashDrawer")
        If BaseKey Is Nothing Then
            RetrieveRegistrySubKeys = 0
            Exit Function
        End If
        SubKeys = BaseKey.GetSubKeyNames()

        For Each RegItem As String In SubKeys
            KeyList(KeyCount) = RegItem
            KeyCount += 1
            ' Stops once 128 names are stored: after writing slot 127, KeyCount becomes 128 and
            ' the loop exits.
            If KeyCount > 127 Then
                Exit For
            End If
        Next

        BaseKey.Close()
        RetrieveRegistrySubKeys = KeyCount
    End Function

    ''' <summary>
    ''' Disables every operation control, then turns on those valid for code: 0 no devices, 1
    ''' closed, 2 open, 3 open and claimed or released, 4 enabled. Cases 3 and 4 also read Claimed
    ''' and DeviceEnabled, so those fields must be set before the call.
    ''' </summary>
    Private Sub UpdateState(ByVal code As Integer)

        Button1.Enabled = False : Button2.Enabled = False : CheckBox1.Enabled = False
        Button3.Enabled = False : Button4.Enabled = False : Button5.Enabled = False
        Button6.Enabled = False : Button7.Enabled = False : Button8.Enabled = False
        CheckBox2.Enabled = False
        Button9.Enabled = False : Button10.Enabled = False

        Select Case code
            Case 0 'no devices
                ' Button11 is set only in cases 0 and 1; the other cases leave it as it was.
                Button11.Enabled = False
            Case 1 'close
                Button1.Enabled = True
                Button11.Enabled = True
            Case 2 'open
                Button2.Enabled = True : CheckBox1.Enabled = True
                Button6.Enabled = True
                Button10.Enabled = True
            Case 3 'claimed
                ' For example, code 3 with Claimed True and DeviceEnabled False enables CheckBox1,
                ' Button6, Release and Close, but not Claim or the drawer operations.
                If Not Claimed Then Button2.Enabled = True
                CheckBox1.Enabled = True
                If DeviceEnabled Then
                    Button3.Enabled = True : Button4.Enabled = True : Button5.Enabled = True
                    Button7.Enabled = True : Button8.Enabled = True
                    CheckBox2.Enabled = True
                End If
                Button6.Enabled = True
                If Claimed Then Button9.Enabled = True
                Button10.Enabled = True
            Case 4 'enabled
                If Not Claimed Then Button2.Enabled = True
                CheckBox1.Enabled = True
                Button3.Enabled = True : Button4.Enabled = True : Button5.Enabled = True
                Button6.Enabled = True : Button7.Enabled = True : Button8.Enabled = True
                CheckBox2.Enabled = True
                If Claimed Then Button9.Enabled = True
                Button10.Enabled = True
        End Select

    End Sub

    ''' <summary>
    ''' Closes the control as the form shuts down, whatever state it was left in; the result is not
    ''' checked.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ReturnValue = m_CashDrawer.Close()
    End Sub
#End Region

End Class
