''' <summary>
''' Form1 as the program starts it, driving the card's stand-in (stubs/ART2933.c) through a card
''' folder that each test makes.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own randomly named card folder, so tests never share DO or DI
    ''' files.
    ''' </summary>
    Private ReadOnly Card As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly Dialogs As New List(Of String)
    ''' <summary>
    ''' This is a Windows Forms timer, so it ticks through the message loop, including the loop that
    ''' a modal MsgBox runs.
    ''' </summary>
    Private WithEvents DialogCloser As New Timer With {.Interval = 100}
    Private Window As Form1

    Public Sub New()
        Directory.CreateDirectory(Card)
        ' The variable is set before any Start so Form1 can find the folder;
        ' WithoutACardStartSaysCreateDeviceError clears it to make device creation fail.
        Environment.SetEnvironmentVariable("ART2933_CARD", Card)
        DialogCloser.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The window is closed before the recursive delete, so the form is gone before its card
        ' folder is removed.
        If Window IsNot Nothing AndAlso Not Window.IsDisposed Then Window.Close()
        DialogCloser.Dispose()
        Directory.Delete(Card, True)
    End Sub

    ' MsgBox is modal: its loop runs this timer, which notes the message and closes the dialog.
    Private Sub DialogCloser_Tick(sender As Object, e As EventArgs) Handles DialogCloser.Tick
        ' OpenForms is copied first because closing a form changes that collection during the
        ' loop.
        For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
            If open IsNot Window Then
                ' Mono's message box keeps its text in this field; it draws it with no label.
                Dim textField = open.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                ' If the field is missing, Nothing is recorded, so the dialog is still counted and
                ' closed.
                Dialogs.Add(CStr(textField?.GetValue(open)))
                open.Close()
            End If
        Next
    End Sub

    Private Sub Start()
        Window = New Form1()
        Window.Show()
    End Sub

    Private Function Button(name As String) As Button
        ' The search recurses into nested containers; index 0 throws if no control has that name.
        Return CType(Window.Controls.Find(name, True)(0), Button)
    End Function

    Private Sub AssertShows(name As String, caption As String, color As Color)
        Assert.Equal(caption, Button(name).Text)
        Assert.Equal(color, Button(name).BackColor)
    End Sub

    <Fact>
    Public Sub StartsWithTheCardAndReleasesItOnClose()
        Start()
        Assert.Equal("ART2933_DIO", Window.Text)
        Window.Close()
        Assert.Empty(Dialogs)
    End Sub

    <Fact>
    Public Sub WithoutACardStartSaysCreateDeviceError()
        Environment.SetEnvironmentVariable("ART2933_CARD", Nothing)
        Start()
        Assert.Equal({"CreateDevice Error"}, Dialogs)
    End Sub

    <Fact>
    Public Sub SwitchingAnOutputFlipsOnlyItsChannel()
        Start()
        Button("Button_DO12").PerformClick()
        Button("Button_DO3").PerformClick()
        ' Character i stands for channel i, counted from the left: after DO12 then DO3, positions
        ' 3 and 12 hold 1.
        Assert.Equal("0001000000001000", File.ReadAllText(Path.Combine(Card, "DO")).Trim())
        AssertShows("Button_DO3", "开关3[开]", Color.Green)
        Button("Button_DO3").PerformClick()
        Assert.Equal("0000000000001000", File.ReadAllText(Path.Combine(Card, "DO")).Trim())
        AssertShows("Button_DO3", "开关3[关]", Color.Red)
        Assert.Empty(Dialogs)
    End Sub

    <Fact>
    Public Sub ReadingTheInputsShowsEachChannel()
        ' Positions 1 and 15 hold 1, so DI1 and DI15 should show on and DI0 off.
        File.WriteAllText(Path.Combine(Card, "DI"), "0100000000000001")
        Start()
        Button("Button_ReadDI").PerformClick()
        AssertShows("Button_DI1", "开关1[开]", Color.Green)
        AssertShows("Button_DI15", "开关15[开]", Color.Green)
        AssertShows("Button_DI0", "开关0[关]", Color.Red)
        Assert.Empty(Dialogs)
    End Sub

    <Fact>
    Public Sub AFailedInputReadSaysSoAndKeepsWhatWasLastRead()
        File.WriteAllText(Path.Combine(Card, "DI"), "0100000000000000")
        Start()
        Button("Button_ReadDI").PerformClick()
        ' Deleting the DI file makes the next read fail, while the buttons keep the state from the
        ' first read.
        File.Delete(Path.Combine(Card, "DI"))
        Button("Button_ReadDI").PerformClick()
        Assert.Equal({"ART2933_GetDeviceDI Error..."}, Dialogs)
        AssertShows("Button_DI1", "开关1[开]", Color.Green)
        AssertShows("Button_DI2", "开关2[关]", Color.Red)
    End Sub
End Class
