' Keeps one Boolean setting for a single key in an IApplicationSection, holding the value in
' memory and marking it dirty whenever it is assigned or reset. The constructor fixes the write
' mode and the default before it calls LoadSetting. A missing or unreadable entry therefore falls
' back to that default and, by default, is written back at once. SaveSetting stores the value as
' its ToString text, which LoadSetting turns back into a Boolean with CBool.
Option Strict On
''' <summary>
''' Boolean値をuserOptionとしてレジストリに保存するためのクラス
''' </summary>
''' <remarks></remarks>
Public Class BooleanOption
    Inherits UserOptionBase

    'デフォルト値と値の保持用変数
    Protected blnDefault As Boolean
    ''' <summary>
    ''' Dirty state lives in the base's blnValueChanged. LoadSetting's catch and ResetSetting write
    ''' blnValue directly, which skips the Value setter, so they set the flag themselves.
    ''' </summary>
    Protected blnValue As Boolean

    ''' <summary>
    ''' インスタンス生成
    ''' </summary>
    ''' <param name="appsec">書き込み先のApplicationSection</param>
    ''' <param name="key">キー名</param>
    ''' <param name="defaultValue">デフォルト値</param>
    ''' <param name="WriteInValueChangedOnly">値が変わっていた場合のみ書き込みをする場合はTrue</param>
    ''' <remarks></remarks>
    Public Sub New(ByRef appsec As IApplicationSection, ByVal key As String, Optional ByVal defaultValue As Boolean = False, _
                   Optional ByVal WriteInValueChangedOnly As Boolean = True)
        MyBase.New(appsec, key)
        Me.WriteInValueChangedOnly = WriteInValueChangedOnly
        Me.DefaultValue = defaultValue
        Me.LoadSetting()
    End Sub

    ''' <summary>
    ''' 設定ファイルから設定を読み込む
    ''' </summary>
    ''' <param name="ErrorOverwrite">エラー時にデフォルト値に書き換える</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function LoadSetting(Optional ByVal ErrorOverwrite As Boolean = True) As Boolean
        Dim blnWrite As Boolean = False
        Try
            ' A missing key yields the default's own text, so it parses and nothing is written.
            ' Text that CBool can't convert throws and lands in the catch.
            Me.Value = CBool(Me.myAppSection.ReadKeyValue(Me.strKeyName, Me.blnDefault.ToString))
            ' Cleared after the Value setter marked the value dirty, so a clean load leaves
            ' nothing to write.
            Me.blnValueChanged = False
        Catch ex As Exception
            Me.blnValue = Me.blnDefault
            Me.blnValueChanged = True
            If ErrorOverwrite = True Then
                ' This writes because the flag was just set. SaveSetting catches its own errors,
                ' so True is returned once a save was attempted, not once it succeeded.
                Me.SaveSetting()
                blnWrite = True
                Debug.WriteLine("値が不適切だったため、置き換えました。" & ex.ToString)
            End If
        End Try
        Return blnWrite
    End Function

    ''' <summary>
    ''' 設定をリセットする
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub ResetSetting()
        Me.blnValue = Me.blnDefault
        Me.blnValueChanged = True
    End Sub

    ''' <summary>
    ''' 設定をレジストリに書き込む
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SaveSetting()
        Try
            If Me.blnWriteInValueChangedOnly = False OrElse Me.blnValueChanged = True Then
                'メインの動作はここ
                Me.myAppSection.WriteKeyValue(Me.strKeyName, Me.blnValue.ToString)
                Me.blnValueChanged = False
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 保持している値のセットと取得
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Value() As Boolean
        Get
            Return blnValue
        End Get
        Set(ByVal Value As Boolean)
            Me.blnValue = Value
            Me.blnValueChanged = True
        End Set
    End Property

    ''' <summary>
    ''' デフォルト値の参照と設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DefaultValue() As Boolean
        Get
            Return blnDefault
        End Get
        Set(ByVal Value As Boolean)
            Me.blnDefault = Value
        End Set
    End Property
   
End Class
