' Keeps one Integer setting for a key in an IApplicationSection, with optional lower and upper
' bounds that the Value and DefaultValue setters enforce by throwing ApplicationException. Each
' constructor sets the write mode, then any bounds, then the default, and calls LoadSetting last,
' so both the default and the loaded value are checked against bounds already in place.
' LoadSetting parses the stored text with CInt and routes it through Value. A parse failure or a
' bound violation falls back to the default and, by default, writes it back. The value is marked
' dirty on every assignment and reset, and SaveSetting writes only when it is dirty unless
' WriteInValueChangedOnly is False.
Option Strict On
''' <summary>
''' 整数値をユーザの設定としてレジストリに保存するためのクラス
''' </summary>
''' <remarks>
''' DefaultValue:デフォルトの値を指定/取得
''' Value:現在保持している値を設定/取得
''' CheckMax:MaxValueに設定している値を超える値を設定しないか(デフォルトFalse)
''' CheckMini:MiniValueに設定している値未満の値を設定しないか(デフォルトFalse)
''' MaxValue:Maxに設定している値を設定/取得
''' MiniValue:Miniに設定している値を設定/取得
''' ValueChanged:保持している値が変化しているか否かを取得
''' WriteInValueChangedOnly:値が変化している場合のみ書き込みを行うか否か(デフォルトTrue)
''' </remarks>
Public Class IntegerOption
    Inherits UserOptionBase

    'デフォルトの値
    Protected intDefault As Integer
    '現在の値
    Protected intValue As Integer
    '最小値制限を行っているか(デフォルトですべての最小値を許可するのでFalse)
    Protected intMini As Integer
    ''' <summary>
    ''' Bound checks stay off until MiniValue is assigned, which turns this flag on. CheckMini can
    ''' turn it off again without losing intMini.
    ''' </summary>
    Protected blnCheckMini As Boolean = False
    '最大値制限を行っているか(デフォルトですべての最大値を許可するのでFalse)
    Protected intMax As Integer
    ''' <summary>
    ''' The upper bound uses the same pairing: MaxValue turns this on, and CheckMax toggles it.
    ''' </summary>
    Protected blnCheckMax As Boolean = False

    ''' <summary>
    ''' コンストラクタ：デフォルト値を指定するIntegerOptionオブジェクトを生成
    ''' </summary>
    ''' <param name="appsec">書き込み先のApplicationSection</param>
    ''' <param name="key">項目名</param>
    ''' <param name="defaultValue">デフォルト値</param>
    ''' <param name="WriteInValueChangedOnly">値が変わっていた場合のみ書き込みをする場合はTrue</param>
    ''' <remarks></remarks>
    Public Sub New(ByRef appsec As IApplicationSection, ByVal key As String, Optional ByVal defaultValue As Integer = 0, Optional ByVal WriteInValueChangedOnly As Boolean = True)
        MyBase.New(appsec, key)
        'すべての初期化が済んだ時点においてデフォルト値を設定
        Me.WriteInValueChangedOnly = WriteInValueChangedOnly
        Me.DefaultValue = defaultValue
        '読み込み
        Me.LoadSetting()

    End Sub

    ''' <summary>
    ''' コンストラクタ：最大値、最小値いずれかのチェックと、デフォルト値を指定するオプションオブジェクトを生成 
    ''' </summary>
    ''' <param name="appsec">書き込み先のApplicationSection</param>
    ''' <param name="key">項目名</param>
    ''' <param name="MiniOrMax">最大/最小値</param>
    ''' <param name="limit">最大値をチェックする場合はLIMITWAY.MAXを、最小値の場合はLIMITWAY.MINIを指定</param>
    ''' <param name="defaultValue">デフォルト値</param>
    ''' <remarks></remarks>
    Public Sub New(ByRef appsec As IApplicationSection, ByVal key As String, ByVal MiniOrMax As Integer, ByVal limit As LIMITWAY, Optional ByVal defaultValue As Integer = 0, Optional ByVal WriteInValueChangedOnly As Boolean = True)
        MyBase.New(appsec, key)
        Me.WriteInValueChangedOnly = WriteInValueChangedOnly
        ' Only the chosen bound is enabled, and any other LIMITWAY value enables neither. The
        ' bound is set before DefaultValue, so a default outside it throws from the constructor.
        Select Case limit
            Case LIMITWAY.MINI
                'Mini
                Me.MiniValue = MiniOrMax
            Case LIMITWAY.MAX
                'MAX
                Me.MaxValue = MiniOrMax
        End Select
        Me.DefaultValue = defaultValue
        Me.LoadSetting()
    End Sub

    ''' <summary>
    ''' コンストラクタ：最大値、最小値両方をチェックし、デフォルト値を指定するオプションを生成
    ''' </summary>
    ''' <param name="appsec">書き込み先のApplicationSection</param>
    ''' <param name="key">項目名</param>
    ''' <param name="mini">最小値</param>
    ''' <param name="max">最大値</param>
    ''' <param name="defaultValue">デフォルト値</param>
    ''' <param name="WriteInValueChangedOnly">値が変わっていた場合のみ書き込みをする場合はTrue</param>
    ''' <remarks></remarks>
    Public Sub New(ByRef appsec As IApplicationSection, ByVal key As String, ByVal mini As Integer, ByVal max As Integer, Optional ByVal defaultValue As Integer = 0, Optional ByVal WriteInValueChangedOnly As Boolean = True)
        MyBase.New(appsec, key)
        Me.WriteInValueChangedOnly = WriteInValueChangedOnly
        ' Nothing checks that mini is at most max. With mini 5 and max 3, every value fails one of
        ' the two checks, so even the default assignment throws.
        Me.MiniValue = mini
        Me.MaxValue = max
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
        '書き込み発生無し
        Dim blnWrite As Boolean = False
        Try
            ' Example with bounds 1..10: stored "25" parses but the Value setter throws, while
            ' "abc" or "3000000000" makes CInt throw; either way control goes to the catch. Stored
            ' "4.5" becomes 4, because CInt rounds halves to even.
            Me.Value = CInt(Me.myAppSection.ReadKeyValue(strKeyName, intDefault.ToString))
            ' Reset after the Value setter set it, so a clean load leaves nothing to write.
            Me.blnValueChanged = False
        Catch ex As Exception
            ' Assigned to the field directly, so the fallback skips the bound check. The default
            ' passed that check when DefaultValue was set, unless the bounds changed later.
            Me.intValue = Me.intDefault
            blnValueChanged = True
            '強制上書きがTrueの場合は上書きする
            If ErrorOverwrite = True Then
                Me.SaveSetting()
                ' Reports that a save was attempted. SaveSetting swallows write errors, so this is
                ' True even if the write itself failed.
                blnWrite = True
                Debug.WriteLine("値が不適切だったため、置き換えました。" & ex.ToString)
            End If
        End Try

        Return blnWrite
    End Function

    ''' <summary>
    ''' 設定を保存する
    ''' </summary>
    ''' <remarks>強制上書きの場合は不適切な値を適切なものに書き換えます</remarks>
    Public Overrides Sub SaveSetting()
        Try

            If Me.blnWriteInValueChangedOnly = False OrElse Me.blnValueChanged = True Then
                'メインの動作はここ
                Me.myAppSection.WriteKeyValue(Me.strKeyName, Me.intValue.ToString)
                ' Only reached after a successful write. If WriteKeyValue throws, the flag stays
                ' True and the next save tries again.
                Me.blnValueChanged = False
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 設定をリセットする
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub ResetSetting()
        Me.intValue = Me.intDefault
        Me.blnValueChanged = True
    End Sub

    ''' <summary>
    ''' デフォルト値の設定と取得
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DefaultValue() As Integer
        Get
            Return Me.intDefault
        End Get
        Set(ByVal Value As Integer)
            ' Both checks run, and either one failing rejects the value and leaves intDefault as
            ' it was.
            If Me.checkMiniValueIsSafe(Value) = False Or Me.checkMaxValueIsSafe(Value) = False Then
                '許容値でない場合は例外を発生
                Throw New ApplicationException("値が適切でありません")
            End If
            Me.intDefault = Value
        End Set
    End Property

    ''' <summary>
    ''' 保持中の値の取得と設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <exception cref="ApplicationException">不適切な値を設定した場合発生</exception>
    Public Property Value() As Integer
        Get
            Return Me.intValue
        End Get
        Set(ByVal Value As Integer)
            ' Same rule as DefaultValue, but a rejected value also leaves the dirty flag
            ' untouched.
            If Me.checkMiniValueIsSafe(Value) = False Or Me.checkMaxValueIsSafe(Value) = False Then
                '許容値でない場合

                Throw New ApplicationException("値が適切でありません")
            End If
            Me.intValue = Value
            Me.blnValueChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Miniを設定しているかと、設定している値の取得
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MiniValue() As Integer
        Get
            Return intMini
        End Get
        Set(ByVal Value As Integer)
            ' The current value is not rechecked when a bound changes, so intValue may sit outside
            ' a bound that is set afterwards.
            intMini = Value
            Me.blnCheckMini = True
        End Set
    End Property
    ''' <summary>
    ''' 最小値をチェックする場合はTrue
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CheckMini() As Boolean
        Get
            Return Me.blnCheckMini
        End Get
        Set(ByVal Value As Boolean)
            Me.blnCheckMini = Value
        End Set
    End Property

    ''' <summary>
    ''' Maxを設定しているかと、設定している値の取得
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MaxValue() As Integer
        Get
            Return intMax
        End Get
        Set(ByVal Value As Integer)
            intMax = Value
            Me.blnCheckMax = True
        End Set
    End Property

    ''' <summary>
    ''' 最大値をチェックする場合はTrue
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CheckMax() As Boolean
        Get
            Return Me.blnCheckMax
        End Get
        Set(ByVal Value As Boolean)
            Me.blnCheckMax = Value
        End Set
    End Property

    ''' <summary>
    ''' 引数の値がミニマム値のチェックに引っかかった場合はFalse
    ''' </summary>
    ''' <param name="value">チェックする値</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function checkMiniValueIsSafe(ByVal value As Integer) As Boolean
        ' The bound itself is allowed. Example with intMini 0: -1 fails and 0 passes.
        If Me.blnCheckMini AndAlso value < intMini Then
            'strictがTrueでminiをチェックするように設定してあるときmini未満の値なら(NG)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 引数の値がMAX値のチェックに引っかかった場合はFalse
    ''' </summary>
    ''' <param name="value">チェックする値</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function checkMaxValueIsSafe(ByVal value As Integer) As Boolean
        ' The upper bound is inclusive too: with intMax 10, 10 passes and 11 fails.
        If Me.blnCheckMax AndAlso intMax < value Then
            'strictがTrueでmaxをチェックするように設定してあるときmaxを超える場合
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Tells the single-limit constructor which bound its MiniOrMax argument sets.
    ''' </summary>
    Public Enum LIMITWAY
        MINI
        MAX
    End Enum

End Class
