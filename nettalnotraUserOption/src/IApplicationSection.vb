''' <summary>
''' レジストリ、SaveSettingと設定ファイルなどの書き込み先の差異を吸収するためのクラスIF
''' </summary>
''' <remarks></remarks>
Public Interface IApplicationSection

    ''' <summary>
    ''' レジストリ内設定の場合は会社名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Company() As String
    ''' <summary>
    ''' レジストリ内設定の場合は製品名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Product() As String
    ''' <summary>
    ''' レジストリ内設定の場合は設定項目の分類
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Section() As String
    ''' <summary>
    ''' 値の書き込み
    ''' </summary>
    ''' <param name="key">キー値</param>
    ''' <param name="value">書込文字列</param>
    ''' <remarks></remarks>
    Sub WriteKeyValue(ByVal key As String, ByVal value As String)
    ''' <summary>
    ''' 値の読み出し
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <param name="defaultvalue">デフォルト値</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function ReadKeyValue(ByVal key As String, ByVal defaultvalue As String) As String
End Interface
