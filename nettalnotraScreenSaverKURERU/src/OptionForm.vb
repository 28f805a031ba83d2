''' <summary>
''' 設定ダイアログ(/c)
''' </summary>
''' <remarks></remarks>
Public Class OptionForm

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Copies the values held in OptionModule into the controls as the dialog opens, so it starts
    ''' from what was last saved, or from each option's default.
    ''' </summary>
    Private Sub OptionForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        trackDarkness.Value = OptionModule.optDarkness.Value
        chkSmooth.Checked = OptionModule.optSmooth.Value
        chkWithoutControlKey.Checked = OptionModule.optWithoutControlKey.Value
    End Sub

    ''' <summary>
    ''' Moves every control value into its option before any save, then saves each one, so the
    ''' values are only written when the user presses OK.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        OptionModule.optDarkness.Value = trackDarkness.Value
        OptionModule.optSmooth.Value = chkSmooth.Checked
        OptionModule.optWithoutControlKey.Value = chkWithoutControlKey.Checked
        OptionModule.optDarkness.SaveSetting()
        OptionModule.optSmooth.SaveSetting()
        OptionModule.optWithoutControlKey.SaveSetting()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without writing anything back, so the stored values stay as they were; the test's
    ''' Escape run checks this.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
