''' <summary>
''' The Norraren USB HID I/O board: finds and opens it, and sends it one output report a command.
''' </summary>
Public Class Norraren
    Public Const WM_DEVICECHANGE As Int32 = &H219
    Public Const DBT_DEVICEARRIVAL As Int32 = &H8000
    Public Const DBT_DEVICEREMOVECOMPLETE As Int32 = &H8004

    Private Const VendorID As Int16 = &H2047
    Private Const ProductID As Int16 = &H301

    ' A report is the report ID (0), the command byte and its arguments; an answer echoes the
    ' command byte and holds its data after it.
    Private Const REPORT_LENGTH As Int32 = 65
    Private Const CMD_GET_INFO As Byte = &H1
    Private Const CMD_READ_PORTS As Byte = &H2
    Private Const CMD_WRITE_PORT As Byte = &H3
    Private Const CMD_LED_CTRL As Byte = &H4
    Private Const CMD_LED_PWR As Byte = &H5

    Private Const GENERIC_READ As Int32 = &H80000000
    Private Const GENERIC_WRITE As Int32 = &H40000000
    Private Const FILE_SHARE_READ As Int32 = &H1
    Private Const FILE_SHARE_WRITE As Int32 = &H2
    Private Const OPEN_EXISTING As Int32 = 3
    Private Shared ReadOnly INVALID_HANDLE_VALUE As New IntPtr(-1)

    <StructLayout(LayoutKind.Sequential)>
    Private Structure HIDD_ATTRIBUTES
        Dim Size As Int32
        Dim VendorID As Int16
        Dim ProductID As Int16
        Dim VersionNumber As Int16
    End Structure

    Public Structure DeviceInfo
        Dim Version As Byte
        Dim Month As Byte
        Dim Day As Byte
        ' Years since 2000.
        Dim Year As Byte
    End Structure

    ' "kernel32" and not "kernel32.dll": Mono's own configuration maps the latter onto itself.
    <DllImport("kernel32", CharSet:=CharSet.Unicode)>
    Private Shared Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As Int32, ByVal dwShareMode As Int32, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Int32, ByVal dwFlagsAndAttributes As Int32, ByVal hTemplateFile As IntPtr) As IntPtr
    End Function

    <DllImport("kernel32", CharSet:=CharSet.Unicode)>
    Private Shared Function CloseHandle(ByVal hObject As IntPtr) As Boolean
    End Function

    <DllImport("hid.dll", CharSet:=CharSet.Unicode)>
    Private Shared Function HidD_GetAttributes(ByVal HidDeviceObject As IntPtr, ByRef Attributes As HIDD_ATTRIBUTES) As <MarshalAs(UnmanagedType.U1)> Boolean
    End Function

    <DllImport("hid.dll", CharSet:=CharSet.Unicode)>
    Private Shared Function HidD_SetOutputReport(ByVal HidDeviceObject As IntPtr, ByVal lpReportBuffer() As Byte, ByVal ReportBufferLength As Int32) As <MarshalAs(UnmanagedType.U1)> Boolean
    End Function

    <DllImport("hid.dll", CharSet:=CharSet.Unicode)>
    Private Shared Function HidD_GetInputReport(ByVal HidDeviceObject As IntPtr, <[In], Out> ByVal lpReportBuffer() As Byte, ByVal ReportBufferLength As Int32) As <MarshalAs(UnmanagedType.U1)> Boolean
    End Function

    Public ReadOnly MyDeviceManagement As New DeviceManagement
    Public DeviceName As String = ""
    Public Info As DeviceInfo
    Private deviceHandle As IntPtr = IntPtr.Zero

    Public ReadOnly Property IsOpen As Boolean
        Get
            Return deviceHandle <> IntPtr.Zero
        End Get
    End Property

    ''' <summary>
    ''' Looks among the present HID devices for the board's vendor and product id; DeviceName then
    ''' holds its device path name.
    ''' </summary>
    Public Function FindDevice() As Boolean
        For Each devicePathName As String In MyDeviceManagement.FindDevicePathNames()
            ' Opened without access, which is enough to read the attributes.
            Dim hidHandle As IntPtr = CreateFile(devicePathName, 0, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
            If hidHandle = INVALID_HANDLE_VALUE Then Continue For

            Dim attributes As New HIDD_ATTRIBUTES
            attributes.Size = Marshal.SizeOf(attributes)
            Dim found As Boolean = HidD_GetAttributes(hidHandle, attributes) AndAlso attributes.VendorID = VendorID AndAlso attributes.ProductID = ProductID
            CloseHandle(hidHandle)

            If found Then
                DeviceName = devicePathName
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Opens devicePathName for reading and writing; "" opens the device that FindDevice found.
    ''' </summary>
    Public Function OpenDevice(ByVal devicePathName As String) As Boolean
        If devicePathName = "" Then devicePathName = DeviceName

        Dim hidHandle As IntPtr = CreateFile(devicePathName, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If hidHandle = INVALID_HANDLE_VALUE Then Return False

        deviceHandle = hidHandle
        DeviceName = devicePathName
        Return True
    End Function

    Public Sub CloseDevice()
        If IsOpen Then
            CloseHandle(deviceHandle)
            deviceHandle = IntPtr.Zero
        End If
    End Sub

    Public Sub GetDeviceInfo()
        Dim answer() As Byte = Query(CMD_GET_INFO)
        Info.Version = answer(2)
        Info.Month = answer(3)
        Info.Day = answer(4)
        Info.Year = answer(5)
    End Sub

    Public Sub ReadPorts(ByRef Port0 As Byte, ByRef Port1 As Byte)
        Dim answer() As Byte = Query(CMD_READ_PORTS)
        Port0 = answer(2)
        Port1 = answer(3)
    End Sub

    Public Sub WritePort(ByVal port As Byte, ByVal value As Byte)
        SendCommand(CMD_WRITE_PORT, port, value)
    End Sub

    ''' <summary>
    ''' Sets LED led (0 to 7) off (mode 0), on (1) or flashing (2).
    ''' </summary>
    Public Sub LEDCtrl(ByVal led As Byte, ByVal mode As Byte)
        SendCommand(CMD_LED_CTRL, led, mode)
    End Sub

    ''' <summary>
    ''' Sets the power of LED led (0 to 7) in percent.
    ''' </summary>
    Public Sub LEDPwr(ByVal led As Byte, ByVal power As Byte)
        SendCommand(CMD_LED_PWR, led, power)
    End Sub

    Private Sub SendCommand(ByVal command As Byte, ByVal ParamArray arguments() As Byte)
        Dim report(REPORT_LENGTH - 1) As Byte
        report(1) = command
        arguments.CopyTo(report, 2)

        If Not HidD_SetOutputReport(deviceHandle, report, report.Length) Then
            Throw New IOException("HidD_SetOutputReport failed for command " & command)
        End If
    End Sub

    ''' <summary>
    ''' Sends command and returns the board's answer, an input report.
    ''' </summary>
    Private Function Query(ByVal command As Byte) As Byte()
        SendCommand(command)

        Dim answer(REPORT_LENGTH - 1) As Byte
        If Not HidD_GetInputReport(deviceHandle, answer, answer.Length) Then
            Throw New IOException("HidD_GetInputReport failed for command " & command)
        End If

        Return answer
    End Function
End Class
