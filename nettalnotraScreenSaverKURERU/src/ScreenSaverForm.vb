' Shows a still picture of the screen, or a preview background, under a black overlay whose
' opacity comes from the darkness option. When smooth mode is on, a timer raises the overlay's
' strength step by step from zero. setDarkness recomputes the overlay's alpha after each step. Key
' presses close the form.
Imports System.Windows.Forms
Imports net.talnotra.ScreenSaver


Partial Public Class ScreenSaverForm

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    '========================================================
    '  ENTRY POINT
    '========================================================
    <STAThread()> Public Shared Sub Main()
        Application.Run(New ScreenSaverForm())
    End Sub

    '========================================================
    '  EVENT HANDLER
    '========================================================
    Private Sub ScreenSaverForm_LoadOptionForm() Handles MyBase.LoadOptionForm
        frmOption = New OptionForm
    End Sub
    Private Sub ScreenSaverForm_StartScreenSave(ByVal preview As Boolean) Handles MyBase.StartScreenSave
        If OptionModule.optSmooth.Value Then
            ' Starting at zero makes the overlay fully transparent, so the timer's steps can fade
            ' the darkness in.
            sngSmoothLevel = 0.0F
            timerSmooth.Enabled = True
        End If
        If blnPreview Then
            Me.BackgroundImage = getPreviewBackscreen()
        Else
            Me.BackgroundImage = ScreenCapture.GetPicture()
        End If
        If Not preview Then Me.AddMouseEventHandler(picView)
        setDarkness()
    End Sub
    Private sngSmoothLevel As Single = 1.0F
    Private intSmoothLevel As Integer = 0
    Private intSmoothLevelMax As Integer = 20
    Private Sub setDarkness()
        ' Alpha scales with the option and the fade level: a value of 50 out of 100 at level 0.5
        ' gives 255*0.5*0.5 = 63.75, which CInt rounds to 64.
        Dim intDarkness As Integer = CInt(255 * OptionModule.optDarkness.Value / OptionModule.optDarkness.MaxValue * sngSmoothLevel)
        If intDarkness < 0 Then
            intDarkness = 0
        ElseIf intDarkness > 255 Then
            intDarkness = 255
        End If

        Me.picView.BackColor = Color.FromArgb(intDarkness, 0, 0, 0)
    End Sub
    Protected Overrides Sub handleControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If OptionModule.optWithoutControlKey.Value Then
            ' With this option on, pressing Ctrl alone leaves the form open.
            If e.KeyCode <> Keys.ControlKey Then
                Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub timerSmooth_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerSmooth.Tick
        ' The level climbs to 21, giving 1.05, which the 255 clamp absorbs. The next tick stops
        ' the timer at exactly 1.0.
        If intSmoothLevel > intSmoothLevelMax Then
            timerSmooth.Enabled = False
            sngSmoothLevel = 1.0F
        Else
            intSmoothLevel += 1
            sngSmoothLevel = CType(intSmoothLevel / intSmoothLevelMax, Single)
        End If
        setDarkness()
    End Sub
End Class
