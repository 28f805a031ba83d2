' Keeps a window rectangle as four Integer entries in an IApplicationSection, named by the key
' plus a _LEFT, _TOP, _WIDTH or _HEIGHT suffix. The default is either a fixed rectangle or a size
' centred on the primary screen, which getDefaultBounds computes when it is needed. The Value
' setter can reject sizes outside optional minimum and maximum sizes and, when CheckLocation is
' on, rectangles that touch no screen. Constructors set the write mode, then the limits, then the
' default, and call LoadSetting last, so stored values are checked against those limits. A parse
' failure or a rejection falls back to the default and, by default, writes it back.
Option Strict On
Imports System.Drawing
Imports System.Windows.Forms
''' <summary>
''' ユーザが設定した、Form他以外の場所にもあるWindowの範囲情報を取得するクラス
''' </summary>
''' <remarks>
''' プロパティーを適切に設定する事で手軽にWindow用オプションを設定できます
''' </remarks>
Public Class WindowBoundsOption
    Inherits UserOptionBase

    Protected myScreen As Screen
    '現在保持している値
    Protected rectBounds As Rectangle

    '初期値が中央表示かどうか(TrueならdefaultLocationは常に中央に表示)
    Protected blnDefaultCenter As Boolean
    ''' <summary>
    ''' getDefaultBounds ignores this while blnDefaultCenter is True. Assigning DefaultLocation or
    ''' DefaultValue clears that flag.
    ''' </summary>
    Protected pointDefaultLocation As Point
    ''' <summary>
    ''' Used in both modes, and in centred mode it is the only fixed part of the default.
    ''' </summary>
    Protected sizeDefault As Size

    '変数を設定するときに範囲をチェックするか
    Protected blnCheckLocation As Boolean

    'SubKeyに付加するその項目の座標とかに関する文字列定数
    Public Const KEYPLUS_LEFT As String = "_LEFT"
    ''' <summary>
    ''' With key "Main" the four entries are Main_LEFT, Main_TOP, Main_WIDTH and Main_HEIGHT.
    ''' Renaming a suffix orphans values already stored under the old name.
    ''' </summary>
    Public Const KEYPLUS_TOP As String = "_TOP"
    Public Const KEYPLUS_WIDTH As String = "_WIDTH"
    Public Const KEYPLUS_HEIGHT As String = "_HEIGHT"

    ''' <summary>
    ''' デフォルト値を引数から設定するインスタンス作成
    ''' </summary>
    ''' <param name="appsec"></param>
    ''' <param name="key">キー名</param>
    ''' <param name="defaultValue">デフォルトの四角形設定</param>
    ''' <param name="WriteInValueChangedOnly">値が変わっていた場合のみ書き込みをする場合はTrue</param>
    ''' <remarks></remarks>
    Sub New(ByRef appsec As IApplicationSection, _
            ByVal key As String, _
            ByVal defaultValue As Rectangle, _
            Optional ByVal WriteInValueChangedOnly As Boolean = True)
        MyBase.New(appsec, key)
        Me.WriteInValueChangedOnly = WriteInValueChangedOnly
        ' DefaultValue sets both the location and the size and turns centring off.
        Me.DefaultValue = defaultValue
        Me.LoadSetting()
    End Sub

    ''' <summary>
    ''' デフォルト値として中央に表示し、サイズだけを規定するインスタンス生成
    ''' </summary>
    ''' <param name="appsec"></param>
    ''' <param name="key">キー名</param>
    ''' <param name="defaultSize">デフォルトのサイズ</param>
    ''' <param name="WriteInValueChangedOnly">値が変わっていた場合のみ書き込みをする場合はTrue</param>
    ''' <remarks></remarks>
    Sub New(ByRef appsec As IApplicationSection, _
            ByVal key As String, _
            ByVal defaultSize As Size, _
            Optional ByVal WriteInValueChangedOnly As Boolean = True)
        MyBase.New(appsec, key)
        Me.WriteInValueChangedOnly = WriteInValueChangedOnly
        ' Centring is turned on before DefaultSize is set. DefaultSize leaves the flag alone,
        ' while DefaultLocation or DefaultValue would turn it off.
        Me.DefaultIsCenter = True
        Me.DefaultSize = defaultSize
        Me.LoadSetting()
    End Sub

    ''' <summary>
    ''' 最大最小どちらか一つを設定し、デフォルトを指定するインスタンスを生成
    ''' </summary>
    ''' <param name="appsec"></param>
    ''' <param name="key">キー名</param>
    ''' <param name="MiniOrMax">最小値設定である場合はMIniを、最大値の場合はMaxを指定</param>
    ''' <param name="limit">最小値制限の場合はMINIを、最大値制限の場合はMAXを指定</param>
    ''' <param name="defaultValue">デフォルトの座標と大きさ</param>
    ''' <param name="WriteInValueChangedOnly">値が変わっていた場合のみ書き込みをする場合はTrue</param>
    ''' <remarks></remarks>
    Sub New(ByRef appsec As IApplicationSection, _
            ByVal key As String, _
            ByVal MiniOrMax As Drawing.Size, _
            ByVal limit As LIMITWAY, _
            ByVal defaultValue As Rectangle, _
            Optional ByVal WriteInValueChangedOnly As Boolean = True)
        MyBase.New(appsec, key)
        Me.WriteInValueChangedOnly = WriteInValueChangedOnly
        ' Only the chosen limit is enabled. It is set before LoadSetting, so a stored size beyond
        ' it is replaced by the default.
        Select Case limit
            Case LIMITWAY.MINI
                'MINI
                Me.MinimumSize = MiniOrMax
            Case LIMITWAY.MAX
                'MAX
                Me.MaximumSize = MiniOrMax
        End Select
        Me.DefaultValue = defaultValue
        Me.LoadSetting()
    End Sub


    ''' <summary>
    ''' 最大最小どちらか一つを設定し、デフォルトは中央にとるインスタンスを生成
    ''' </summary>
    ''' <param name="appsec"></param>
    ''' <param name="key">キー名</param>
    ''' <param name="MiniOrMax">最小値設定である場合はMIniを、最大値の場合はMaxを指定</param>
    ''' <param name="limit">最小値制限の場合はMINIを、最大値制限の場合はMAXを指定</param>
    ''' <param name="defaultSize">デフォルトのサイズ</param>
    ''' <param name="WriteInValueChangedOnly">値が変わっていた場合のみ書き込みをする場合はTrue</param>
    ''' <remarks></remarks>
    Sub New(ByRef appsec As IApplicationSection, _
            ByVal key As String, _
            ByVal MiniOrMax As Drawing.Size, _
            ByVal limit As LIMITWAY, _
            ByVal defaultSize As Size, _
            Optional ByVal WriteInValueChangedOnly As Boolean = True)
        MyBase.New(appsec, key)
        Me.WriteInValueChangedOnly = WriteInValueChangedOnly
        Select Case limit
            Case LIMITWAY.MINI
                'MINI
                Me.MinimumSize = MiniOrMax
            Case LIMITWAY.MAX
                'MAX
                Me.MaximumSize = MiniOrMax
        End Select
        Me.DefaultIsCenter = True
        Me.DefaultSize = defaultSize
        Me.LoadSetting()
    End Sub

    ''' <summary>
    ''' 最大最小値両方を指定し、デフォルト値を指定するインスタンスを返す
    ''' </summary>
    ''' <param name="appsec"></param>
    ''' <param name="key">キー名</param>
    ''' <param name="Mini">許容される最小値</param>
    ''' <param name="Max">許容される最大値</param>
    ''' <param name="defaultValue">デフォルト値</param>
    ''' <param name="WriteInValueChangedOnly">値が変わっていた場合のみ書き込みをする場合はTrue</param>
    ''' <remarks></remarks>
    Sub New(ByRef appsec As IApplicationSection, _
            ByVal key As String, _
            ByVal mini As Size, _
            ByVal max As Size, _
            ByVal defaultValue As Rectangle, _
            Optional ByVal WriteInValueChangedOnly As Boolean = True)
        MyBase.New(appsec, key)
        Me.WriteInValueChangedOnly = WriteInValueChangedOnly
        ' Nothing checks that mini fits inside max. If it doesn't, every size fails one of the
        ' checks and each load falls back to the default.
        Me.MinimumSize = mini
        Me.MaximumSize = max
        Me.DefaultValue = defaultValue
        Me.LoadSetting()
    End Sub

    ''' <summary>
    ''' 最大最小値両方を指定し、デフォルト値を指定するインスタンスを返す
    ''' </summary>
    ''' <param name="appsec"></param>
    ''' <param name="key">キー名</param>
    ''' <param name="Mini">許容される最小値</param>
    ''' <param name="Max">許容される最大値</param>
    ''' <param name="defaultSize">デフォルトのサイズ(中央に表示します)</param>
    ''' <param name="WriteInValueChangedOnly">値が変わっていた場合のみ書き込みをする場合はTrue</param>
    ''' <remarks></remarks>
    Sub New(ByRef appsec As IApplicationSection, _
            ByVal key As String, _
            ByVal mini As Size, _
            ByVal max As Size, _
            ByVal defaultSize As Size, _
            Optional ByVal WriteInValueChangedOnly As Boolean = True)
        MyBase.New(appsec, key)
        Me.WriteInValueChangedOnly = WriteInValueChangedOnly
        Me.MinimumSize = mini
        Me.MaximumSize = max
        Me.DefaultIsCenter = True
        Me.DefaultSize = defaultSize
        Me.LoadSetting()
    End Sub

    ''' <summary>
    ''' 設定ファイルから設定を読み込む
    ''' </summary>
    ''' <param name="ErrorOverwrite">エラー時にデフォルト値に書き換える</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function LoadSetting(Optional ByVal ErrorOverwrite As Boolean = True) As Boolean
        'デフォルト戻りは書き込み発生無し
        Dim blnWriteValue As Boolean = False

        'デフォルト値の取得
        Dim rectDefault As Rectangle
        ' Each missing entry falls back on its own, so a stored width with no stored height yields
        ' the stored width and the default height.
        Dim recttemp As Rectangle
        ' Computed once here, so a centred default uses the primary screen's size at load time.
        ' Its parts also serve as the per-entry fallbacks below.
        rectDefault = Me.getDefaultBounds()

        'try開始
        Try
            '座標の取得
            Dim pointTemp As Point = _
                New Point(CInt(myAppSection.ReadKeyValue(Me.strKeyName & KEYPLUS_LEFT, rectDefault.Left.ToString)), _
                          CInt(Me.myAppSection.ReadKeyValue(Me.strKeyName & KEYPLUS_TOP, rectDefault.Top.ToString)))
            recttemp.Location = pointTemp
            'サイズの取得
            Dim sizeTemp As Size = _
                New Size(CInt(Me.myAppSection.ReadKeyValue(Me.strKeyName & KEYPLUS_WIDTH, rectDefault.Width.ToString)), _
                         CInt(Me.myAppSection.ReadKeyValue(Me.strKeyName & KEYPLUS_HEIGHT, rectDefault.Height.ToString)))
            ' The result is assigned through Value, so the size limits and the screen check apply.
            ' A rejection throws into the catch, just like a CInt failure on non-numeric text.
            recttemp.Size = sizeTemp
            '読み込まれた値から設定する
            Value = recttemp

            '初期化完了
            blnValueChanged = False

            'エラーが発生、読み込みに失敗した場合の処理
        Catch ex As Exception
            '保有値をデフォルト値と置き換え
            rectBounds = rectDefault
            ' The default went into rectBounds directly, bypassing the limits and the screen
            ' check. The flag is set so that the save below writes it.
            blnValueChanged = True

            'エラー時上書きがTrueの場合は上書きする
            If ErrorOverwrite = True Then
                Me.SaveSetting()
                ' True means a save was attempted, since SaveSetting swallows its own errors.
                blnWriteValue = True
                Debug.WriteLine("値が不適切だったため、置き換えました。" & ex.ToString)
            End If
        End Try

        '書き込み有無を返す
        Return blnWriteValue
    End Function

    ''' <summary>
    ''' 設定を保存する
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SaveSetting()
        Try
            ' With WriteInValueChangedOnly False, this writes all four entries on every call.
            If blnWriteInValueChangedOnly = False OrElse blnValueChanged = True Then
                'メインの動作はここ
                'X座標の書き込み
                Me.myAppSection.WriteKeyValue(strKeyName & KEYPLUS_LEFT, rectBounds.Left.ToString)
                'Y座標の書き込み
                Me.myAppSection.WriteKeyValue(strKeyName & KEYPLUS_TOP, rectBounds.Top.ToString)
                '幅の書き込み
                Me.myAppSection.WriteKeyValue(strKeyName & KEYPLUS_WIDTH, rectBounds.Width.ToString)
                '高さの書き込み
                Me.myAppSection.WriteKeyValue(strKeyName & KEYPLUS_HEIGHT, rectBounds.Height.ToString)

            End If
            '書き込み完了、値は書き換わっていない
            Me.blnValueChanged = False

        Catch ex As Exception
            ' If any write throws, the earlier entries are already written and the flag is not
            ' cleared, so the next save writes all four again. When nothing needed writing, the
            ' flag is cleared anyway.
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 設定を初期化する
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub ResetSetting()
        ' Uses getDefaultBounds, so a centred default is recomputed for the current primary
        ' screen, unlike the DefaultValue getter.
        rectBounds = Me.getDefaultBounds()
        blnValueChanged = True
    End Sub

    ''' <summary>
    ''' 保持している長方形
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Value() As Rectangle
        Get
            Return rectBounds
        End Get
        Set(ByVal value As Rectangle)
            '範囲チェックがTrueの場合
            If Me.blnCheckMinimumSize = True Then
                ' Both dimensions must meet the minimum, and an equal size passes. Example: a
                ' minimum of 300x200 rejects 299x500.
                If value.Size.Width >= sizeMini.Width AndAlso value.Size.Height >= sizeMini.Height Then
                    '最小値より大きい場合何もしない
                Else
                    '以下の場合は例外を投げる
                    Throw New ApplicationException("サイズが最小サイズ未満です")
                End If
            End If
            ' The maximum is inclusive per dimension as well. These checks run before anything is
            ' stored, so a rejected rectangle leaves rectBounds and the dirty flag as they were.
            If Me.blnCheckMaximumSize = True Then
                'Maxの場合
                If value.Size.Width <= sizeMax.Width AndAlso _
                    value.Size.Height <= sizeMax.Height Then
                    '何もしない
                Else
                    Throw New ApplicationException("サイズが最大サイズを超えています")
                End If
            End If

            '座標チェックがTrueの場合
            If Me.blnCheckLocation = True Then
                ' Any overlap with any screen is enough. Example with one 1920x1080 screen at 0,0:
                ' a 500-wide rectangle at X -600 ends at -100 and is rejected, while one at X -499
                ' overlaps by one pixel column and passes.
                Dim blnDisplayPossibility As Boolean = False
                Dim oneScreen As Screen
                'フラグが立っていない場合見つかるまでサーチ
                For Each oneScreen In Screen.AllScreens()
                    Dim boundsTarget As Rectangle = oneScreen.Bounds
                    ' IntersectsWith counts only a real overlap, so a rectangle that merely
                    ' touches a screen edge does not intersect.
                    If boundsTarget.IntersectsWith(value) = True Then
                        'もし一部分でもかぶっている場合はそこに表示してもよいと返す
                        blnDisplayPossibility = True
                        ' Stops at the first overlapping screen, so the order of AllScreens
                        ' doesn't affect the result.
                        Exit For
                    End If
                Next

                'TrueならValueに現在値を入れる
                If blnDisplayPossibility = True Then
                    '代入して終了
                    rectBounds = value
                Else
                    '保持値を変化させないが座標が合わないので例外
                    Throw New ApplicationException(" 現在のディスプレイの範囲外です ")
                End If
            End If

            '通常の処理
            '値変更フラグを立てる
            blnValueChanged = True
            ' Also reached after the screen check passes, which already assigned the same value.
            ' The flag is set here in every accepted case.
            rectBounds = value
        End Set
    End Property


    ''' <summary>
    ''' 指定座標がディスプレイ内に含まれているか「いずれかのスクリーンと」判定して、Valueでの値変更を許可するか否か返す
    ''' </summary>
    ''' <value></value>
    ''' <returns>座標がスクリーンとかぶっている場合にTrueを返す</returns>
    ''' <remarks></remarks>
    Public Property CheckLocation() As Boolean
        Get
            Return blnCheckLocation
        End Get
        Set(ByVal Value As Boolean)
            ' Turning this on does not recheck the value already held.
            blnCheckLocation = Value
        End Set
    End Property

    ''' <summary>
    ''' デフォルトの長方形を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function getDefaultBounds() As Rectangle
        ' Rectangle is a Structure, so rect starts at 0,0 with zero size before the size and
        ' location are filled in.
        Dim rect As Rectangle
        rect.Size = Me.sizeDefault
        ' Example: a 1920x1080 primary screen with a default size of 800x600 gives location (560,
        ' 240). An odd difference such as 1920-801 gives 559.5, which CInt rounds to even, 560. A
        ' default wider than the screen gives a negative X.
        If blnDefaultCenter = True Then
            'デフォルト値がセンターの場合であった場合センターに表示
            Dim scrBounds As Rectangle = Screen.PrimaryScreen.Bounds
            Dim centerPoint As Point = New Point( _
                    CInt((scrBounds.Width - Me.sizeDefault.Width) / 2), _
                    CInt((scrBounds.Height - Me.sizeDefault.Height) / 2))
            rect.Location = centerPoint
        Else
            'デフォルト値がセンターでない場合はとる
            rect.Location = Me.pointDefaultLocation
        End If
        Return rect
    End Function

    ''' <summary>
    ''' デフォルト値が中央になる場合Trueを返す
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DefaultIsCenter() As Boolean
        Get
            Return blnDefaultCenter
        End Get
        Set(ByVal Value As Boolean)
            blnDefaultCenter = Value
        End Set
    End Property

    ''' <summary>
    ''' デフォルトの座標を返す(DefaultIsCenterがTrueの場合座標は設定時点においてセンターに設定される)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DefaultLocation() As Point
        Get
            Return pointDefaultLocation
        End Get
        Set(ByVal Value As Point)
            pointDefaultLocation = Value
            ' Giving an explicit location always leaves centred mode.
            Me.blnDefaultCenter = False
        End Set
    End Property

    ''' <summary>
    ''' デフォルトの大きさを返す
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DefaultSize() As Size
        Get
            Return sizeDefault
        End Get
        Set(ByVal Value As Size)
            sizeDefault = Value
        End Set
    End Property

    ''' <summary>
    ''' デフォルト値の長方形を返す
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DefaultValue() As Rectangle
        Get
            ' Built from the stored fields only, so in centred mode this returns the last explicit
            ' location, or 0,0 if none was set, rather than the centred rectangle.
            Return New Rectangle(pointDefaultLocation, sizeDefault)
        End Get
        Set(ByVal Value As Rectangle)
            Me.pointDefaultLocation = Value.Location
            Me.sizeDefault = value.Size
            ' Also switches off centring, so the given location is what getDefaultBounds returns.
            Me.blnDefaultCenter = False
        End Set
    End Property

    'ここからMinimumSizeに対する操作
    '初期化していないと勝手に処理されるので要データ取得
    Protected sizeMini As Size
    ''' <summary>
    ''' Off until MinimumSize is assigned, which enables it. CheckMinimumSize can disable it without
    ''' clearing sizeMini.
    ''' </summary>
    Protected blnCheckMinimumSize As Boolean
    ''' <summary>
    ''' 設定可能な最小サイズの取得
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MinimumSize() As Size
        Get
            Return sizeMini
        End Get
        Set(ByVal Value As Size)
            sizeMini = Value
            ' Setting a limit does not recheck the value already held.
            blnCheckMinimumSize = True
        End Set
    End Property

    ''' <summary>
    ''' 最小値チェックを有効にするか(デフォルトではFalse)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CheckMinimumSize() As Boolean
        Get
            Return blnCheckMinimumSize
        End Get
        Set(ByVal Value As Boolean)
            blnCheckMinimumSize = Value
        End Set
    End Property

    ''' <summary>
    ''' 最大サイズの情報と設定を行う
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected sizeMax As Size
    ''' <summary>
    ''' The maximum uses the same scheme: assigning MaximumSize turns this on, and CheckMaximumSize
    ''' toggles it.
    ''' </summary>
    Protected blnCheckMaximumSize As Boolean
    Public Property MaximumSize() As Size
        Get
            Return sizeMax
        End Get
        Set(ByVal Value As Size)
            sizeMax = Value
            blnCheckMaximumSize = True
        End Set
    End Property

    ''' <summary>
    ''' 最大値チェックを有効にするか、無効にするか
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CheckMaximumSize() As Boolean
        Get
            Return blnCheckMaximumSize
        End Get
        Set(ByVal Value As Boolean)
            blnCheckMaximumSize = Value
        End Set
    End Property

    ''' <summary>
    ''' Tells the single-limit constructors whether MiniOrMax becomes MinimumSize or MaximumSize.
    ''' </summary>
    Public Enum LIMITWAY
        MINI
        MAX
    End Enum
End Class
