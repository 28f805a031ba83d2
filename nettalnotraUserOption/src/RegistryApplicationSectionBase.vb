''' <summary>
''' レジストリに書くための親クラス
''' </summary>
''' <remarks></remarks>
Public MustInherit Class RegistryApplicationSectionBase
    Implements IApplicationSection

    '会社名
    Protected strCompany As String
    '製品名
    Protected strProduct As String
    '整理番号
    Protected strSection As String

    '設定の書き込み先
    Protected myRegistryKey As Microsoft.Win32.RegistryKey

    '設定項目を書き込むレジストリ
    Protected MustOverride Sub refreshRegistryKey()

    ''' <summary>
    ''' このクラスはMustInheritプロパティなので単独でインスタンスを生成できません
    ''' </summary>
    ''' <param name="company">会社名</param>
    ''' <param name="product">製品名</param>
    ''' <param name="section">項目名</param>
    ''' <remarks></remarks>
    Sub New(ByVal company As String, ByVal product As String, Optional ByVal section As String = "Option")
        ' The three names are stored before refreshRegistryKey runs because the derived override
        ' builds its key path from them, such as Software\company\product\section in the
        ' current-user and local-machine subclasses.
        strCompany = company
        strProduct = product
        strSection = section
        ' This runs from the base constructor, so the derived override executes before any derived
        ' constructor body and can rely only on these base fields.
        Me.refreshRegistryKey()
    End Sub

    ''' <summary>
    ''' レジストリを設定する会社名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Company() As String Implements IApplicationSection.Company
        Get
            Return strCompany
        End Get
        Set(ByVal Value As String)
            strCompany = Value
            ' The old key is closed before a new one is opened for the changed path. Product and
            ' Section do the same close and reopen, so every later read and write goes to the new
            ' path.
            myRegistryKey.Close()
            Me.refreshRegistryKey()
        End Set
    End Property

    ''' <summary>
    ''' レジストリを設定する製品名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Product() As String Implements IApplicationSection.Product
        Get
            Return strProduct
        End Get
        Set(ByVal Value As String)
            strProduct = Value
            myRegistryKey.Close()
            Me.refreshRegistryKey()
        End Set
    End Property

    ''' <summary>
    ''' レジストリ上の値を読み出す
    ''' </summary>
    ''' <param name="key">キー名</param>
    ''' <param name="defaultvalue">デフォルト値</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadKeyValue(ByVal key As String, ByVal defaultvalue As String) As String Implements IApplicationSection.ReadKeyValue
        ' GetValue returns defaultvalue when the name is absent, and ToString turns a stored value
        ' of any registry type into text for the caller to parse.
        Return myRegistryKey.GetValue(key, defaultvalue).ToString()
    End Function

    ''' <summary>
    ''' レジストリ項目名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Section() As String Implements IApplicationSection.Section
        Get
            Return strSection
        End Get
        Set(ByVal Value As String)
            strSection = Value
            myRegistryKey.Close()
            Me.refreshRegistryKey()
        End Set
    End Property

    ''' <summary>
    ''' レジストリに書き込み
    ''' </summary>
    ''' <param name="key">キー名</param>
    ''' <param name="value">書き込む文字列</param>
    ''' <remarks></remarks>
    Public Sub WriteKeyValue(ByVal key As String, ByVal value As String) Implements IApplicationSection.WriteKeyValue
        ' SetValue given a String stores a string value, creating the name if it is absent.
        myRegistryKey.SetValue(key, value)
    End Sub


End Class
