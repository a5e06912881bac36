' The board is the stand-in's one board, shared by every test.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each job as a person does it: the buttons of a shown Form1, on the stand-in's board.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ' Exported by the stand-in for the tests only.
    Private Declare Function StubLedPower Lib "hid.dll" (ByVal led As Int32) As Int32

    ''' <summary>
    ''' xUnit builds a new Form1Tests for each test, so every test gets its own shown Form1, and
    ''' Dispose closes its board and the form afterwards.
    ''' </summary>
    Private ReadOnly form As New Form1

    Public Sub New()
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' CloseDevice does nothing once IsOpen is False, so tests that already closed the board,
        ' such as the close and quit tests, also pass through here.
        Board.CloseDevice()
        form.Dispose()
    End Sub

    Private ReadOnly Property Board As Norraren
        Get
            ' The board is read from the form's private field myNorraren by reflection. If the
            ' name or flags stop matching, GetField returns Nothing and this line throws
            ' NullReferenceException.
            Return CType(GetType(Form1).GetField("myNorraren", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), Norraren)
        End Get
    End Property

    Private Function ReadPort1() As String
        form.Button_ReadPorts.PerformClick()
        Return form.TextBox_RdP1.Text
    End Function

    ''' <summary>
    ''' Open is clicked first because with no handle open the write report reaches no board.
    ''' </summary>
    Private Sub OpenWithPort1(ByVal value As String)
        form.ButtonOpen.PerformClick()
        form.TextBox_WrP1.Text = value
        form.Button_WriteP1.PerformClick()
    End Sub

    <Fact>
    Public Sub OpenShowsTheBoardsNameAndFirmwareInfo()
        form.ButtonOpen.PerformClick()

        Assert.True(Board.IsOpen)
        ' vid_2047 and pid_0301 are Norraren's VendorID and ProductID in lowercase hex, the ids
        ' FindDevice matched.
        Assert.StartsWith("DeviceName: \\?\hid#vid_2047&pid_0301#", form.Label_DeviceName.Text)
        ' Answer bytes 2 to 5 of CMD_GET_INFO become Version 2, Month 6, Day 15 and Year 16, which
        ' is years since 2000 and so shows as 2016.
        Assert.Equal("DeviceInfo: Firmware Version 2  6/15/2016", form.Label_DeviceInfo.Text)
    End Sub

    <Fact>
    Public Sub CloseResetsTheLabels()
        form.ButtonOpen.PerformClick()
        ' A second click on the same button closes the board again.
        form.ButtonOpen.PerformClick()

        Assert.False(Board.IsOpen)
        Assert.Equal("Open", form.ButtonOpen.Text)
        Assert.Equal("DeviceName:", form.Label_DeviceName.Text)
        Assert.Equal("DeviceInfo:", form.Label_DeviceInfo.Text)
    End Sub

    <Fact>
    Public Sub WrittenPortsReadBack()
        ' 85 is 01010101 and 170 is 10101010, so a swapped or mixed-up port would show in the
        ' readback.
        OpenWithPort1("85")
        form.TextBox_WrP0.Text = "170"
        form.Button_WriteP0.PerformClick()

        Assert.Equal("85", ReadPort1())
        Assert.Equal("170", form.TextBox_RdP0.Text)
    End Sub

    <Fact>
    Public Sub LedButtonsDriveTheirPort1Bit()
        ' All eight bits of port 1 start at 1, so switching on LED 2 clears bit 2 and gives 255 -
        ' 4 = 251.
        OpenWithPort1("255")
        form.ComboBox_LED.SelectedIndex = 2

        form.Button_LED_ON.PerformClick()
        Assert.Equal("251", ReadPort1())
        form.Button_LED_OFF.PerformClick()
        Assert.Equal("255", ReadPort1())

        ' A flashing LED's bit changes every half second.
        form.Button_LED_FLASH.PerformClick()
        Dim seen As New SortedSet(Of String)
        Dim watch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        ' Port 1 is polled every 50 ms for at most 3 s until both states are seen. SortedSet
        ' orders the strings, so the assert doesn't depend on which state came first.
        Do While seen.Count < 2 AndAlso watch.ElapsedMilliseconds < 3000
            seen.Add(ReadPort1())
            Thread.Sleep(50)
        Loop
        Assert.Equal(New String() {"251", "255"}, seen)
    End Sub

    <Fact>
    Public Sub PowerButtonSetsTheLedsPower()
        form.ButtonOpen.PerformClick()
        form.ComboBox_LED.SelectedIndex = 3
        form.TextBox_Power.Text = "50"

        form.Button_LED_POWER.PerformClick()

        Assert.Equal(50, StubLedPower(3))
    End Sub

    <Fact>
    Public Sub QuitClosesTheBoardAndTheWindow()
        form.ButtonOpen.PerformClick()

        form.ButtonQuit.PerformClick()

        Assert.False(Board.IsOpen)
        Assert.True(form.IsDisposed)
    End Sub
End Class

''' <summary>
''' The rules and error paths of Norraren and DeviceManagement that the jobs rest on.
''' </summary>
Public Class NorrarenTests
    <Fact>
    Public Sub OpenDeviceFailsForAPathNotPresent()
        Dim board As New Norraren

        ' No present device has this path, so CreateFile returns INVALID_HANDLE_VALUE and
        ' deviceHandle stays IntPtr.Zero.
        Assert.False(board.OpenDevice("\\?\hid#vid_9999&pid_9999#0#{4d1e55b2-f16f-11cf-88cb-001111000030}"))
        Assert.False(board.IsOpen)
    End Sub

    <Fact>
    Public Sub ARefusedReportThrows()
        ' SendCommand turns the False from HidD_SetOutputReport into an IOException.
        Dim board As New Norraren

        ' Nothing is open, so the report reaches no board.
        Assert.Throws(Of IOException)(Sub() board.WritePort(0, 1))
    End Sub

    <Fact>
    Public Sub DeviceNameMatchTakesOnlyThisDevicesInterfaceBroadcast()
        Dim deviceManagement As New DeviceManagement
        Const name As String = "\\?\hid#vid_2047&pid_0301#1#{4d1e55b2-f16f-11cf-88cb-001111000030}"

        ' ToUpper tests the case-insensitive compare, and 0302 changes a single digit.
        Assert.True(deviceManagement.DeviceNameMatch(Broadcast(5, name.ToUpper()), name))
        Assert.False(deviceManagement.DeviceNameMatch(Broadcast(5, name.Replace("0301", "0302")), name))
        ' A volume broadcast (type 2) holds no device name.
        Assert.False(deviceManagement.DeviceNameMatch(Broadcast(2, name), name))
    End Sub

    ''' <summary>
    ''' A WM_DEVICECHANGE arrival message whose LParam is a DEV_BROADCAST_DEVICEINTERFACE.
    ''' </summary>
    Private Shared Function Broadcast(ByVal deviceType As Int32, ByVal deviceName As String) As Message
        ' The 28 bytes before the name match BROADCAST_NAME_OFFSET, and the name takes two bytes
        ' per char plus its terminator. A 70-char name gives 28 + 71 * 2 = 170.
        Dim size As Int32 = 28 + (deviceName.Length + 1) * 2
        Dim lParam As IntPtr = Marshal.AllocHGlobal(size)
        Marshal.WriteInt32(lParam, 0, size)
        Marshal.WriteInt32(lParam, 4, deviceType)
        Marshal.WriteInt32(lParam, 8, 0)
        Dim nameChars() As Char = (deviceName & ControlChars.NullChar).ToCharArray()
        ' The Char array is copied as UTF-16, which PtrToStringUni in DeviceNameMatch reads up to
        ' the null char.
        Marshal.Copy(nameChars, 0, IntPtr.Add(lParam, 28), nameChars.Length)
        Return Message.Create(IntPtr.Zero, Norraren.WM_DEVICECHANGE, New IntPtr(Norraren.DBT_DEVICEARRIVAL), lParam)
    End Function
End Class
