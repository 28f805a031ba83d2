''' <summary>
''' レジストリに書き込みを行い、保持状態の参照・設定を含む動作を規定するInterface
''' </summary>
''' <remarks></remarks>
Public Interface IUserOption
    ''' <summary>
    ''' 値が書き換わったか否かのフラグの状態を読む/設定する
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property ValueChanged() As Boolean

    ''' <summary>
    ''' Registryに書き込む際のキー名を設定/取得する
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property KeyName() As String

    ''' <summary>
    ''' 値が変わっていた場合のみ書き込みをする場合はTrue
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property WriteInValueChangedOnly() As Boolean

    ''' <summary>
    ''' この値がいずれの書き込み先を表しているかを読む
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property ApplicationSection() As IApplicationSection
    ''' <summary>
    ''' 書き込み先のApplicationSectionを表すオブジェクトを設定する
    ''' </summary>
    ''' <param name="appsec"></param>
    ''' <remarks></remarks>
    Sub setApplicationSection(ByRef appsec As IApplicationSection)

    ''' <summary>
    ''' 設定を読み込む
    ''' </summary>
    ''' <param name="ErrorOverwrite">設定読み込みに失敗した場合、デフォルト値で上書きする場合はTrue</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function LoadSetting(Optional ByVal ErrorOverwrite As Boolean = True) As Boolean

    ''' <summary>
    ''' 設定を書き込む
    ''' </summary>
    ''' <remarks>このメソッドの代わりにUpdateというメソッドがある場合、このメソッドを実行するようにアップデートメソッドを定義することが多くなってます</remarks>
    Sub SaveSetting()

    ''' <summary>
    ''' 設定をデフォルトに戻す
    ''' </summary>
    ''' <remarks></remarks>
    Sub ResetSetting()
End Interface
