Partial Public Class OptionForm
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblDarkness As System.Windows.Forms.Label
    Friend WithEvents trackDarkness As System.Windows.Forms.TrackBar
    Friend WithEvents chkSmooth As System.Windows.Forms.CheckBox
    Friend WithEvents chkWithoutControlKey As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    'メモ : 以下のプロシージャは、Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblDarkness = New System.Windows.Forms.Label()
        Me.trackDarkness = New System.Windows.Forms.TrackBar()
        Me.chkSmooth = New System.Windows.Forms.CheckBox()
        Me.chkWithoutControlKey = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblDarkness
        '
        Me.lblDarkness.Location = New System.Drawing.Point(12, 15)
        Me.lblDarkness.Name = "lblDarkness"
        Me.lblDarkness.Size = New System.Drawing.Size(60, 20)
        Me.lblDarkness.Text = "暗さ"
        '
        'trackDarkness
        '
        Me.trackDarkness.Location = New System.Drawing.Point(80, 10)
        Me.trackDarkness.Maximum = 10
        Me.trackDarkness.Minimum = 0
        Me.trackDarkness.Name = "trackDarkness"
        Me.trackDarkness.Size = New System.Drawing.Size(200, 45)
        Me.trackDarkness.TabIndex = 0
        '
        'chkSmooth
        '
        Me.chkSmooth.Location = New System.Drawing.Point(12, 65)
        Me.chkSmooth.Name = "chkSmooth"
        Me.chkSmooth.Size = New System.Drawing.Size(268, 20)
        Me.chkSmooth.TabIndex = 1
        Me.chkSmooth.Text = "徐々に暗くする"
        '
        'chkWithoutControlKey
        '
        Me.chkWithoutControlKey.Location = New System.Drawing.Point(12, 90)
        Me.chkWithoutControlKey.Name = "chkWithoutControlKey"
        Me.chkWithoutControlKey.Size = New System.Drawing.Size(268, 20)
        Me.chkWithoutControlKey.TabIndex = 2
        Me.chkWithoutControlKey.Text = "Ctrlキーだけでは終了しない"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(112, 125)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 25)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(200, 125)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 25)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "キャンセル"
        '
        'OptionForm
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(292, 162)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblDarkness, Me.trackDarkness, Me.chkSmooth, Me.chkWithoutControlKey, Me.btnOK, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OptionForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "KURERU の設定"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
