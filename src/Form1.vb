Public Class Form1
    Dim myNorraren As New Norraren
    ''' <summary>
    ''' One button toggles the connection: when a device is already open it is closed and the labels
    ''' are reset, otherwise a search is made, and the button only switches to "Close" when the open
    ''' succeeds.
    ''' </summary>
    Private Sub ButtonOpen_Click(sender As Object, e As EventArgs) Handles ButtonOpen.Click
        Try
            If myNorraren.IsOpen = True Then
                myNorraren.CloseDevice()
                ButtonOpen.Text = "Open"
                Label_Status.Text = "Status: Device closed"

                Label_DeviceName.Text = "DeviceName:"
                Label_DeviceInfo.Text = "DeviceInfo:"
            ElseIf myNorraren.FindDevice = True Then
                Label_Status.Text = "Status: Found Device"
                Label_DeviceName.Text = "DeviceName: " + myNorraren.DeviceName

                If myNorraren.OpenDevice("") = True Then
                    Label_Status.Text = "Status: Device Openned!"
                    ButtonOpen.Text = "Close"

                    ' GetDeviceInfo has to run before Info is read, because Info is only used
                    ' after this call. The year is kept as an offset from 2000, so a stored 15
                    ' displays as 2015.
                    myNorraren.GetDeviceInfo()
                    Label_DeviceInfo.Text = "DeviceInfo: Firmware Version " & myNorraren.Info.Version & "  " & myNorraren.Info.Month & "/" & myNorraren.Info.Day & "/" & (2000 + myNorraren.Info.Year)
                Else
                    Label_Status.Text = "Status: Device detected but failed to open device"
                    Label_DeviceName.Text = "DeviceName:"
                    Label_DeviceInfo.Text = "DeviceInfo:"
                End If

            Else
                Label_Status.Text = "Found NOT Device"
                Label_DeviceName.Text = ""
                Label_DeviceInfo.Text = ""
            End If
        Catch ex As Exception


            ' Name is the form's own Name property, reported as the module in the message box.
            DisplayException(Name, ex)
        End Try
    End Sub

    Private Sub ButtonQuit_Click(sender As Object, e As EventArgs) Handles ButtonQuit.Click
        ' CloseDevice is called whether or not the device was opened, so the form never closes
        ' with the device left open.
        myNorraren.CloseDevice()
        Me.Close()
    End Sub

    Private Sub Button_ReadPorts_Click(sender As Object, e As EventArgs) Handles Button_ReadPorts.Click
        Try
            ' Every device action below starts with this guard, which warns the user and returns
            ' without touching the device when nothing is open.
            If IsOpen() = False Then Exit Sub

            Dim Port0 As Byte
            Dim Port1 As Byte
            ' ReadPorts fills both bytes through its arguments, which arrive here initialised to
            ' zero.
            myNorraren.ReadPorts(Port0, Port1)

            ' The Byte is converted implicitly to its decimal text, so a port value of 255 shows
            ' as "255".
            TextBox_RdP0.Text = Port0
            TextBox_RdP1.Text = Port1

        Catch ex As Exception
            DisplayException(Name, ex)
        End Try

    End Sub

    Private Sub Button_LED_OFF_Click(sender As Object, e As EventArgs) Handles Button_LED_OFF.Click
        Try
            If IsOpen() = False Then Exit Sub

            ' The same LEDCtrl call serves three buttons; only the last argument differs, 0 here,
            ' 1 for ON and 2 for FLASH. The first argument is the LED picked in the combo box.
            myNorraren.LEDCtrl(ComboBox_LED.SelectedIndex, 0)

        Catch ex As Exception
            DisplayException(Name, ex)
        End Try
    End Sub

    Private Sub Button_LED_ON_Click(sender As Object, e As EventArgs) Handles Button_LED_ON.Click
        Try
            If IsOpen() = False Then Exit Sub

            myNorraren.LEDCtrl(ComboBox_LED.SelectedIndex, 1)

        Catch ex As Exception
            DisplayException(Name, ex)
        End Try
    End Sub

    Private Sub Button_LED_FLASH_Click(sender As Object, e As EventArgs) Handles Button_LED_FLASH.Click
        Try
            If IsOpen() = False Then Exit Sub

            myNorraren.LEDCtrl(ComboBox_LED.SelectedIndex, 2)

        Catch ex As Exception
            DisplayException(Name, ex)
        End Try
    End Sub

    Private Sub Button_WriteP0_Click(sender As Object, e As EventArgs) Handles Button_WriteP0.Click
        Try
            If IsOpen() = False Then Exit Sub

            ' The text box content is passed as typed; Form1_Load starts it at "255".
            myNorraren.WritePort(0, TextBox_WrP0.Text)

        Catch ex As Exception
            DisplayException(Name, ex)
        End Try
    End Sub

    Private Sub Button_WriteP1_Click(sender As Object, e As EventArgs) Handles Button_WriteP1.Click
        Try
            If IsOpen() = False Then Exit Sub

            myNorraren.WritePort(1, TextBox_WrP1.Text)

        Catch ex As Exception
            DisplayException(Name, ex)
        End Try
    End Sub

    Private Sub Button_LED_POWER_Click(sender As Object, e As EventArgs) Handles Button_LED_POWER.Click
        Try
            If IsOpen() = False Then Exit Sub

            ' LEDPwr takes the selected LED index and the power text, which Form1_Load starts at
            ' "100".
            myNorraren.LEDPwr(ComboBox_LED.SelectedIndex, TextBox_Power.Text)

        Catch ex As Exception
            DisplayException(Name, ex)
        End Try
    End Sub

    Private Function IsOpen() As Boolean
        If myNorraren.IsOpen = False Then
            MessageBox.Show("Device not openned. Open device first!", "Warning", MessageBoxButtons.OK)
            Return False
        End If

        Return True
    End Function

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBox_WrP0.Text = "255"
        TextBox_WrP1.Text = "255"
        TextBox_Power.Text = "100"

        ' Selecting index 0 at load means SelectedIndex is never -1 when the LED buttons pass it
        ' on.
        ComboBox_LED.SelectedIndex = 0

        ' Registering this form's window handle is what routes the device-change messages to
        ' WndProc below.
        myNorraren.MyDeviceManagement.RegisterForDeviceNotifications(Handle)
    End Sub

    Public Shared Sub DisplayException(ByVal moduleName As String, ByVal e As Exception)
        Dim message As String = "Exception: " + e.Message + ControlChars.CrLf + "Module: " + moduleName + ControlChars.CrLf + "Method: " + e.TargetSite.Name
        Dim caption As String = "Unexpected Exception"

        MessageBox.Show(message, caption, MessageBoxButtons.OK)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        Try
            ' Only WM_DEVICECHANGE is inspected; every message, including this one, still goes on
            ' to the base WndProc for normal form handling.
            If m.Msg = Norraren.WM_DEVICECHANGE Then
                OnDeviceChange(m)
            End If

            MyBase.WndProc(m)
        Catch ex As Exception

            DisplayException(Name, ex)

            ' After the message box is shown, the exception is rethrown, so it still leaves
            ' WndProc.
            Throw
        End Try
    End Sub

    Friend Sub OnDeviceChange(ByVal m As Message)
        ' The WParam value identifies what is occurring.

        Try
            If (m.WParam.ToInt32() = Norraren.DBT_DEVICEARRIVAL) Then
                ' Arrivals and removals of other devices are ignored; only a notification matching
                ' the name found by FindDevice is acted on.
                If myNorraren.MyDeviceManagement.DeviceNameMatch(m, myNorraren.DeviceName) Then


                    MessageBox.Show("Device has been attached.", "Message", MessageBoxButtons.OK)
                End If
            ElseIf (m.WParam.ToInt32() = Norraren.DBT_DEVICEREMOVECOMPLETE) Then
                If myNorraren.MyDeviceManagement.DeviceNameMatch(m, myNorraren.DeviceName) Then


                    MessageBox.Show("Device has been removed.", "Message", MessageBoxButtons.OK)
                    ' Closing here, and resetting the caption, makes the next click of ButtonOpen
                    ' search and open again instead of trying to close a handle to a removed
                    ' device.
                    myNorraren.CloseDevice()
                    ButtonOpen.Text = "Open"
                End If
            End If


        Catch ex As Exception

            DisplayException(Name, ex)

            Throw
        End Try
    End Sub
End Class
