' Holds what every option type shares: the target IApplicationSection, the key name, the switch
' that limits writes to changed values, and the dirty flag. Subclasses set that flag on assignment
' and clear it after a load or a successful save. The constructor only stores the section and the
' key. Each subclass then sets its defaults and calls its own LoadSetting, which reads from the
' section stored here. Reading, saving and resetting are left abstract because each value type
' converts and stores itself differently.
Option Strict On
''' <summary>
''' IUserOptionを継承し、繰り返し必要になる内容について補完したMustOverrideなクラス
''' </summary>
''' <remarks></remarks>
Public MustInherit Class UserOptionBase
    Implements IUserOption

    ' IApplicationSectionを設定する
    Protected myAppSection As IApplicationSection
    '設定値の名前を保持
    Protected strKeyName As String
    '値が変化していた場合のみ値を設定するかのフラグ
    Protected blnWriteInValueChangedOnly As Boolean = True
    '値が変化しているかのフラグを保持
    Protected blnValueChanged As Boolean = False

    ''' <summary>MustInheritなプロパティであるため、単独クラスそのものは生成できません</summary>
    ''' <remarks></remarks>
    Sub New(ByRef appsec As IApplicationSection, _
            ByVal key As String)
        ' Section and key are both in place before any subclass constructor body runs, so a
        ' subclass's LoadSetting has them to read from.
        Me.setApplicationSection(appsec)
        Me.KeyName = key
    End Sub


    '書き込み先のApplicationSectionを取得する
    Public ReadOnly Property ApplicationSection() As IApplicationSection Implements IUserOption.ApplicationSection
        Get
            Return Me.myAppSection
        End Get
    End Property

    Public Sub setApplicationSection(ByRef appsec As IApplicationSection) Implements IUserOption.setApplicationSection
        ' Only the object reference is kept. Reassigning the caller's variable afterwards does not
        ' change this field, despite ByRef.
        myAppSection = appsec
    End Sub

    ''' <summary>
    ''' ApplicationSectionのKey部分を設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property KeyName() As String Implements IUserOption.KeyName
        Get
            Return strKeyName
        End Get
        Set(ByVal Value As String)
            strKeyName = Value
        End Set
    End Property

    ''' <summary>
    ''' 値が変化していた場合のみ書き込みをするか(デフォルトはTrue)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property WriteInValueChangedOnly() As Boolean Implements IUserOption.WriteInValueChangedOnly
        Get
            Return blnWriteInValueChangedOnly
        End Get
        Set(ByVal Value As Boolean)
            blnWriteInValueChangedOnly = Value
        End Set
    End Property

    ''' <summary>
    ''' 値が変化しているか否か
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ValueChanged() As Boolean Implements IUserOption.ValueChanged
        Get
            Return blnValueChanged
        End Get
        Set(ByVal Value As Boolean)
            ' Setting this to False makes the next SaveSetting skip writing while
            ' WriteInValueChangedOnly is True. Setting it to True forces a write.
            blnValueChanged = Value
        End Set
    End Property

    ''' <summary>
    ''' 設定ファイルから設定を読み込む
    ''' </summary>
    ''' <param name="ErrorOverwrite">エラー時にデフォルト値に書き換える</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Function LoadSetting(Optional ByVal ErrorOverwrite As Boolean = True) As Boolean Implements IUserOption.LoadSetting
    ''' <summary>
    ''' 設定を保存する
    ''' </summary>
    ''' <remarks></remarks>
    Public MustOverride Sub SaveSetting() Implements IUserOption.SaveSetting
    ''' <summary>
    ''' 設定をデフォルトへ戻す
    ''' </summary>
    ''' <remarks></remarks>
    Public MustOverride Sub ResetSetting() Implements IUserOption.ResetSetting



End Class
