<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ButtonQuit = New System.Windows.Forms.Button()
        Me.ButtonOpen = New System.Windows.Forms.Button()
        Me.Label_DeviceName = New System.Windows.Forms.Label()
        Me.Label_DeviceInfo = New System.Windows.Forms.Label()
        Me.Label_Status = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TextBox_WrP1 = New System.Windows.Forms.TextBox()
        Me.TextBox_WrP0 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox_RdP1 = New System.Windows.Forms.TextBox()
        Me.TextBox_RdP0 = New System.Windows.Forms.TextBox()
        Me.Button_ReadPorts = New System.Windows.Forms.Button()
        Me.Button_WriteP1 = New System.Windows.Forms.Button()
        Me.Button_WriteP0 = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TextBox_Power = New System.Windows.Forms.TextBox()
        Me.Button_LED_POWER = New System.Windows.Forms.Button()
        Me.ComboBox_LED = New System.Windows.Forms.ComboBox()
        Me.Button_LED_FLASH = New System.Windows.Forms.Button()
        Me.Button_LED_ON = New System.Windows.Forms.Button()
        Me.Button_LED_OFF = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonQuit
        '
        Me.ButtonQuit.Location = New System.Drawing.Point(507, 44)
        Me.ButtonQuit.Name = "ButtonQuit"
        Me.ButtonQuit.Size = New System.Drawing.Size(75, 23)
        Me.ButtonQuit.TabIndex = 0
        Me.ButtonQuit.Text = "Quit"
        Me.ButtonQuit.UseVisualStyleBackColor = True
        '
        'ButtonOpen
        '
        Me.ButtonOpen.Location = New System.Drawing.Point(412, 44)
        Me.ButtonOpen.Name = "ButtonOpen"
        Me.ButtonOpen.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOpen.TabIndex = 1
        Me.ButtonOpen.Text = "Open"
        Me.ButtonOpen.UseVisualStyleBackColor = True
        '
        'Label_DeviceName
        '
        Me.Label_DeviceName.AutoSize = True
        Me.Label_DeviceName.Location = New System.Drawing.Point(22, 9)
        Me.Label_DeviceName.Name = "Label_DeviceName"
        Me.Label_DeviceName.Size = New System.Drawing.Size(72, 13)
        Me.Label_DeviceName.TabIndex = 2
        Me.Label_DeviceName.Text = "DeviceName:"
        '
        'Label_DeviceInfo
        '
        Me.Label_DeviceInfo.AutoSize = True
        Me.Label_DeviceInfo.Location = New System.Drawing.Point(22, 32)
        Me.Label_DeviceInfo.Name = "Label_DeviceInfo"
        Me.Label_DeviceInfo.Size = New System.Drawing.Size(62, 13)
        Me.Label_DeviceInfo.TabIndex = 3
        Me.Label_DeviceInfo.Text = "DeviceInfo:"
        '
        'Label_Status
        '
        Me.Label_Status.AutoSize = True
        Me.Label_Status.Location = New System.Drawing.Point(22, 54)
        Me.Label_Status.Name = "Label_Status"
        Me.Label_Status.Size = New System.Drawing.Size(10, 13)
        Me.Label_Status.TabIndex = 4
        Me.Label_Status.Text = ":"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBox_WrP1)
        Me.GroupBox1.Controls.Add(Me.TextBox_WrP0)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TextBox_RdP1)
        Me.GroupBox1.Controls.Add(Me.TextBox_RdP0)
        Me.GroupBox1.Controls.Add(Me.Button_ReadPorts)
        Me.GroupBox1.Controls.Add(Me.Button_WriteP1)
        Me.GroupBox1.Controls.Add(Me.Button_WriteP0)
        Me.GroupBox1.Location = New System.Drawing.Point(31, 86)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(181, 200)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Ports"
        '
        'TextBox_WrP1
        '
        Me.TextBox_WrP1.Location = New System.Drawing.Point(19, 165)
        Me.TextBox_WrP1.Name = "TextBox_WrP1"
        Me.TextBox_WrP1.Size = New System.Drawing.Size(64, 20)
        Me.TextBox_WrP1.TabIndex = 10
        '
        'TextBox_WrP0
        '
        Me.TextBox_WrP0.Location = New System.Drawing.Point(19, 139)
        Me.TextBox_WrP0.Name = "TextBox_WrP0"
        Me.TextBox_WrP0.Size = New System.Drawing.Size(64, 20)
        Me.TextBox_WrP0.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(31, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Port1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(31, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Port0"
        '
        'TextBox_RdP1
        '
        Me.TextBox_RdP1.Location = New System.Drawing.Point(88, 45)
        Me.TextBox_RdP1.Name = "TextBox_RdP1"
        Me.TextBox_RdP1.ReadOnly = True
        Me.TextBox_RdP1.Size = New System.Drawing.Size(43, 20)
        Me.TextBox_RdP1.TabIndex = 6
        '
        'TextBox_RdP0
        '
        Me.TextBox_RdP0.Location = New System.Drawing.Point(88, 19)
        Me.TextBox_RdP0.Name = "TextBox_RdP0"
        Me.TextBox_RdP0.ReadOnly = True
        Me.TextBox_RdP0.Size = New System.Drawing.Size(43, 20)
        Me.TextBox_RdP0.TabIndex = 5
        '
        'Button_ReadPorts
        '
        Me.Button_ReadPorts.Location = New System.Drawing.Point(34, 71)
        Me.Button_ReadPorts.Name = "Button_ReadPorts"
        Me.Button_ReadPorts.Size = New System.Drawing.Size(97, 21)
        Me.Button_ReadPorts.TabIndex = 2
        Me.Button_ReadPorts.Text = "ReadPorts"
        Me.Button_ReadPorts.UseVisualStyleBackColor = True
        '
        'Button_WriteP1
        '
        Me.Button_WriteP1.Location = New System.Drawing.Point(89, 165)
        Me.Button_WriteP1.Name = "Button_WriteP1"
        Me.Button_WriteP1.Size = New System.Drawing.Size(72, 21)
        Me.Button_WriteP1.TabIndex = 1
        Me.Button_WriteP1.Text = "WritePort1"
        Me.Button_WriteP1.UseVisualStyleBackColor = True
        '
        'Button_WriteP0
        '
        Me.Button_WriteP0.Location = New System.Drawing.Point(89, 138)
        Me.Button_WriteP0.Name = "Button_WriteP0"
        Me.Button_WriteP0.Size = New System.Drawing.Size(72, 21)
        Me.Button_WriteP0.TabIndex = 0
        Me.Button_WriteP0.Text = "WritePort0"
        Me.Button_WriteP0.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TextBox_Power)
        Me.GroupBox2.Controls.Add(Me.Button_LED_POWER)
        Me.GroupBox2.Controls.Add(Me.ComboBox_LED)
        Me.GroupBox2.Controls.Add(Me.Button_LED_FLASH)
        Me.GroupBox2.Controls.Add(Me.Button_LED_ON)
        Me.GroupBox2.Controls.Add(Me.Button_LED_OFF)
        Me.GroupBox2.Location = New System.Drawing.Point(218, 86)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(183, 200)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "LEDs (Port1.0-1.7)"
        '
        'TextBox_Power
        '
        Me.TextBox_Power.Location = New System.Drawing.Point(23, 166)
        Me.TextBox_Power.Name = "TextBox_Power"
        Me.TextBox_Power.Size = New System.Drawing.Size(48, 20)
        Me.TextBox_Power.TabIndex = 27
        '
        'Button_LED_POWER
        '
        Me.Button_LED_POWER.Location = New System.Drawing.Point(77, 165)
        Me.Button_LED_POWER.Name = "Button_LED_POWER"
        Me.Button_LED_POWER.Size = New System.Drawing.Size(80, 21)
        Me.Button_LED_POWER.TabIndex = 26
        Me.Button_LED_POWER.Text = "POWER"
        Me.Button_LED_POWER.UseVisualStyleBackColor = True
        '
        'ComboBox_LED
        '
        Me.ComboBox_LED.FormattingEnabled = True
        Me.ComboBox_LED.Items.AddRange(New Object() {"LED0", "LED1", "LED2", "LED3", "LED4", "LED5", "LED6", "LED7"})
        Me.ComboBox_LED.Location = New System.Drawing.Point(34, 27)
        Me.ComboBox_LED.Name = "ComboBox_LED"
        Me.ComboBox_LED.Size = New System.Drawing.Size(121, 21)
        Me.ComboBox_LED.TabIndex = 25
        '
        'Button_LED_FLASH
        '
        Me.Button_LED_FLASH.Location = New System.Drawing.Point(50, 108)
        Me.Button_LED_FLASH.Name = "Button_LED_FLASH"
        Me.Button_LED_FLASH.Size = New System.Drawing.Size(80, 21)
        Me.Button_LED_FLASH.TabIndex = 24
        Me.Button_LED_FLASH.Text = "FLASH"
        Me.Button_LED_FLASH.UseVisualStyleBackColor = True
        '
        'Button_LED_ON
        '
        Me.Button_LED_ON.Location = New System.Drawing.Point(50, 81)
        Me.Button_LED_ON.Name = "Button_LED_ON"
        Me.Button_LED_ON.Size = New System.Drawing.Size(80, 21)
        Me.Button_LED_ON.TabIndex = 23
        Me.Button_LED_ON.Text = "ON"
        Me.Button_LED_ON.UseVisualStyleBackColor = True
        '
        'Button_LED_OFF
        '
        Me.Button_LED_OFF.Location = New System.Drawing.Point(50, 54)
        Me.Button_LED_OFF.Name = "Button_LED_OFF"
        Me.Button_LED_OFF.Size = New System.Drawing.Size(80, 21)
        Me.Button_LED_OFF.TabIndex = 11
        Me.Button_LED_OFF.Text = "OFF"
        Me.Button_LED_OFF.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(589, 290)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label_Status)
        Me.Controls.Add(Me.Label_DeviceInfo)
        Me.Controls.Add(Me.Label_DeviceName)
        Me.Controls.Add(Me.ButtonOpen)
        Me.Controls.Add(Me.ButtonQuit)
        Me.Name = "Form1"
        Me.Text = "Norraren HID VB.Net Ver 0.0"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonQuit As System.Windows.Forms.Button
    Friend WithEvents ButtonOpen As System.Windows.Forms.Button
    Friend WithEvents Label_DeviceName As System.Windows.Forms.Label
    Friend WithEvents Label_DeviceInfo As System.Windows.Forms.Label
    Friend WithEvents Label_Status As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox_WrP1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_WrP0 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox_RdP1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_RdP0 As System.Windows.Forms.TextBox
    Friend WithEvents Button_ReadPorts As System.Windows.Forms.Button
    Friend WithEvents Button_WriteP1 As System.Windows.Forms.Button
    Friend WithEvents Button_WriteP0 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox_Power As System.Windows.Forms.TextBox
    Friend WithEvents Button_LED_POWER As System.Windows.Forms.Button
    Friend WithEvents ComboBox_LED As System.Windows.Forms.ComboBox
    Friend WithEvents Button_LED_FLASH As System.Windows.Forms.Button
    Friend WithEvents Button_LED_ON As System.Windows.Forms.Button
    Friend WithEvents Button_LED_OFF As System.Windows.Forms.Button

End Class
