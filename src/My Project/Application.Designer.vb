Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.HID_VB_NET_APP.Form1
        End Sub
    End Class
End Namespace
