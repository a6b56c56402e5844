''' <summary>
''' Drives a 16-channel ART2933 digital I/O device from a form. Load opens the device at base
''' address &amp;H300 and keeps its handle in hDevice, which every other handler uses, and closing
''' the form releases it. Reading inputs fills bDISts from the device and paints 16 buttons green or
''' red. Each output button click flips its channel in bDOSts and then writes the whole array back
''' to the device.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' One byte per input channel, 0 to 15, refreshed only when the read button is clicked.
    ''' </summary>
    Private bDISts(15) As Byte
    ''' <summary>
    ''' Output state as this form last set it, starting all zero, so the first click on any output
    ''' button switches that channel on.
    ''' </summary>
    Private bDOSts(15) As Byte
    Private hDevice As IntPtr
    Private BaseAddr As UInt16
    Private Sub Button_ReadDI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ReadDI.Click
        '********************************************************************************************
        '获取设备开关量输入状态
        If (&H0 = ART2933.ART2933_GetDeviceDI(hDevice, bDISts(0))) Then
            MsgBox("ART2933_GetDeviceDI Error...")
        End If

        ' The array index equals the channel number, so the loop can pair bDISts(i) with button i.
        Dim aryDIButton(15) As Button

        aryDIButton(0) = Button_DI0
        aryDIButton(1) = Button_DI1
        aryDIButton(2) = Button_DI2
        aryDIButton(3) = Button_DI3
        aryDIButton(4) = Button_DI4
        aryDIButton(5) = Button_DI5
        aryDIButton(6) = Button_DI6
        aryDIButton(7) = Button_DI7

        aryDIButton(8) = Button_DI8
        aryDIButton(9) = Button_DI9
        aryDIButton(10) = Button_DI10
        aryDIButton(11) = Button_DI11
        aryDIButton(12) = Button_DI12
        aryDIButton(13) = Button_DI13
        aryDIButton(14) = Button_DI14
        aryDIButton(15) = Button_DI15

        For Index As Integer = 0 To 15 Step 1

            ' Only a byte of exactly 1 counts as on; any other value is shown as off.
            If (&H1 = bDISts(Index)) Then
                aryDIButton(Index).Text = "开关" + CStr(Index) + "[开]"
                aryDIButton(Index).BackColor = Color.Green
            Else
                aryDIButton(Index).Text = "开关" + CStr(Index) + "[关]"
                aryDIButton(Index).BackColor = Color.Red
            End If
        Next
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '********************************************************************************************
        '根据设备基地址分配设备结构体指针
        BaseAddr = &H300
        hDevice = ART2933.ART2933_CreateDevice(BaseAddr)
        ' A handle of -1 marks a failed create.
        If (New IntPtr(-1) = hDevice) Then
            MsgBox("CreateDevice Error")
            Return
        End If
    End Sub

    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        '********************************************************************************************
        '释放设备结构体指针
        If (&H0 = ART2933.ART2933_ReleaseDevice(hDevice)) Then
            MsgBox("ART2933_ReleaseDevice Error...")
        End If
    End Sub

    Private Sub Button_DO0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_DO0.Click, Button_DO15.Click, Button_DO9.Click, Button_DO10.Click, Button_DO11.Click, Button_DO12.Click, Button_DO13.Click, Button_DO14.Click, Button_DO8.Click, Button_DO7.Click, Button_DO1.Click, Button_DO2.Click, Button_DO3.Click, Button_DO4.Click, Button_DO5.Click, Button_DO6.Click
        Dim btn As Button = CType(sender, Button)
        Dim DONum As Integer
        Dim FlagStr As String = btn.Name

        ' "Button_DO" is 9 characters long, so a button named "Button_DO12" yields "12", which is
        ' channel 12.
        FlagStr = FlagStr.Substring(9, FlagStr.Length - 9)
        DONum = CType(FlagStr, Integer)

        ' The toggle uses the remembered state in bDOSts, not a fresh read from the device.
        If (&H1 = Me.bDOSts(DONum)) Then
            btn.Text = "开关" + DONum.ToString() + "[关]"
            btn.BackColor = Color.Red
            Me.bDOSts(DONum) = &H0
        Else
            btn.Text = "开关" + DONum.ToString() + "[开]"
            btn.BackColor = Color.Green
            Me.bDOSts(DONum) = &H1
        End If
        '*********************************************************************************************
        '设置设备开关量输出
        If (&H0 = ART2933.ART2933_SetDeviceDO(hDevice, bDOSts(0))) Then
            MsgBox("SetDeviceDO Error... ")
        End If
    End Sub
End Class
