''' <summary>
''' Finds the present HID device interfaces through setupapi.dll, registers a window for their
''' device-change broadcasts and reads those broadcasts.
''' </summary>
Public Class DeviceManagement
    Private Const DIGCF_PRESENT As Int32 = &H2
    Private Const DIGCF_DEVICEINTERFACE As Int32 = &H10
    Private Const DBT_DEVTYP_DEVICEINTERFACE As Int32 = 5
    Private Const DEVICE_NOTIFY_WINDOW_HANDLE As Int32 = 0
    ' DEV_BROADCAST_DEVICEINTERFACE: size, device type and reserved, the class GUID, then the name.
    Private Const BROADCAST_NAME_OFFSET As Int32 = 28

    <StructLayout(LayoutKind.Sequential)>
    Private Structure SP_DEVICE_INTERFACE_DATA
        Dim cbSize As Int32
        Dim InterfaceClassGuid As Guid
        Dim Flags As Int32
        Dim Reserved As IntPtr
    End Structure

    <DllImport("hid.dll", CharSet:=CharSet.Unicode)>
    Private Shared Sub HidD_GetHidGuid(ByRef HidGuid As Guid)
    End Sub

    <DllImport("setupapi.dll", CharSet:=CharSet.Unicode)>
    Private Shared Function SetupDiGetClassDevs(ByRef ClassGuid As Guid, ByVal Enumerator As IntPtr, ByVal hwndParent As IntPtr, ByVal Flags As Int32) As IntPtr
    End Function

    <DllImport("setupapi.dll", CharSet:=CharSet.Unicode)>
    Private Shared Function SetupDiEnumDeviceInterfaces(ByVal DeviceInfoSet As IntPtr, ByVal DeviceInfoData As IntPtr, ByRef InterfaceClassGuid As Guid, ByVal MemberIndex As Int32, ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA) As Boolean
    End Function

    <DllImport("setupapi.dll", CharSet:=CharSet.Unicode)>
    Private Shared Function SetupDiGetDeviceInterfaceDetail(ByVal DeviceInfoSet As IntPtr, ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA, ByVal DeviceInterfaceDetailData As IntPtr, ByVal DeviceInterfaceDetailDataSize As Int32, ByRef RequiredSize As Int32, ByVal DeviceInfoData As IntPtr) As Boolean
    End Function

    <DllImport("setupapi.dll", CharSet:=CharSet.Unicode)>
    Private Shared Function SetupDiDestroyDeviceInfoList(ByVal DeviceInfoSet As IntPtr) As Boolean
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Unicode)>
    Private Shared Function RegisterDeviceNotification(ByVal hRecipient As IntPtr, ByVal NotificationFilter As IntPtr, ByVal Flags As Int32) As IntPtr
    End Function

    ''' <summary>
    ''' Returns the device path names of the present HID device interfaces.
    ''' </summary>
    Public Function FindDevicePathNames() As List(Of String)
        Dim devicePathNames As New List(Of String)
        Dim myGuid As Guid
        HidD_GetHidGuid(myGuid)
        Dim deviceInfoSet As IntPtr = SetupDiGetClassDevs(myGuid, IntPtr.Zero, IntPtr.Zero, DIGCF_PRESENT Or DIGCF_DEVICEINTERFACE)
        Dim interfaceData As New SP_DEVICE_INTERFACE_DATA
        interfaceData.cbSize = Marshal.SizeOf(interfaceData)

        Try
            Do While SetupDiEnumDeviceInterfaces(deviceInfoSet, IntPtr.Zero, myGuid, devicePathNames.Count, interfaceData)
                ' The first call only tells the size of the detail data.
                Dim bufferSize As Int32
                SetupDiGetDeviceInterfaceDetail(deviceInfoSet, interfaceData, IntPtr.Zero, 0, bufferSize, IntPtr.Zero)

                Dim detailData As IntPtr = Marshal.AllocHGlobal(bufferSize)
                Try
                    ' cbSize is the size of the fixed part: 8 on 64-bit, 6 on 32-bit.
                    Marshal.WriteInt32(detailData, If(IntPtr.Size = 8, 8, 6))
                    If Not SetupDiGetDeviceInterfaceDetail(deviceInfoSet, interfaceData, detailData, bufferSize, bufferSize, IntPtr.Zero) Then Exit Do

                    ' The path name follows cbSize.
                    devicePathNames.Add(Marshal.PtrToStringUni(IntPtr.Add(detailData, 4)))
                Finally
                    Marshal.FreeHGlobal(detailData)
                End Try
            Loop
        Finally
            SetupDiDestroyDeviceInfoList(deviceInfoSet)
        End Try

        Return devicePathNames
    End Function

    ''' <summary>
    ''' Asks Windows to send the window formHandle the device-change broadcasts of the HID device
    ''' interfaces.
    ''' </summary>
    Public Function RegisterForDeviceNotifications(ByVal formHandle As IntPtr) As Boolean
        Dim myGuid As Guid
        HidD_GetHidGuid(myGuid)

        ' DEV_BROADCAST_DEVICEINTERFACE with an empty name.
        Dim filterSize As Int32 = BROADCAST_NAME_OFFSET + 4
        Dim filter As IntPtr = Marshal.AllocHGlobal(filterSize)
        Try
            Marshal.WriteInt32(filter, 0, filterSize)
            Marshal.WriteInt32(filter, 4, DBT_DEVTYP_DEVICEINTERFACE)
            Marshal.WriteInt32(filter, 8, 0)
            Marshal.Copy(myGuid.ToByteArray(), 0, IntPtr.Add(filter, 12), 16)
            Marshal.WriteInt32(filter, BROADCAST_NAME_OFFSET, 0)

            Return RegisterDeviceNotification(formHandle, filter, DEVICE_NOTIFY_WINDOW_HANDLE) <> IntPtr.Zero
        Finally
            Marshal.FreeHGlobal(filter)
        End Try
    End Function

    ''' <summary>
    ''' True when the WM_DEVICECHANGE message m tells of the device interface devicePathName.
    ''' </summary>
    Public Function DeviceNameMatch(ByVal m As Message, ByVal devicePathName As String) As Boolean
        ' m.LParam points to a DEV_BROADCAST_HDR: size, then device type.
        If Marshal.ReadInt32(m.LParam, 4) <> DBT_DEVTYP_DEVICEINTERFACE Then Return False

        Dim deviceNameString As String = Marshal.PtrToStringUni(IntPtr.Add(m.LParam, BROADCAST_NAME_OFFSET))
        Return String.Compare(deviceNameString, devicePathName, True) = 0
    End Function
End Class
