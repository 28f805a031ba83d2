''' <summary>
''' Visual Basicの標準機能であるGetSettingとSaveSettingを使用するためのクラス
''' </summary>
''' <remarks></remarks>
Public Class VBApplicationSection
    Implements IApplicationSection

    ''' <summary>
    ''' Together with the key, these become the appname and section arguments of GetSetting and
    ''' SaveSetting, which keep values under the current user's VB and VBA Program Settings registry
    ''' area.
    ''' </summary>
    Protected strProduct As String
    Protected strSection As String

    ''' <summary>
    ''' Section defaults to "Option", the same default the registry section classes use.
    ''' </summary>
    Sub New(ByVal ProductName As String, Optional ByVal SectionName As String = "Option")
        Me.strProduct = ProductName
        Me.strSection = SectionName
    End Sub

    ''' <summary>
    ''' アプリケーション(製品)名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Product() As String Implements IApplicationSection.Product
        Get
            Return strProduct
        End Get
        Set(ByVal Value As String)
            ' A change takes effect on the next read or write, as no key is held open.
            strProduct = Value
        End Set
    End Property

    ''' <summary>
    ''' GetSetting/SaveSetting関数のSection引数の値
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
        End Set
    End Property

    ''' <summary>
    ''' CompanyはVBApplicationSectionでは使用できません
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <exception cref="Exception">使用不可能</exception>
    Public Property Company() As String Implements IApplicationSection.Company
        Get
            ' Both accessors throw, so code that reads Company through IApplicationSection can't
            ' use this class.
            Throw New Exception("Company プロパティはサポートされていません")
        End Get
        Set(ByVal Value As String)
            Throw New Exception("Company プロパティはサポートされていません")
        End Set
    End Property

    ''' <summary>
    ''' GetSetting関数を使用して値を呼び出す
    ''' </summary>
    ''' <param name="key">SettingKeyName引数</param>
    ''' <param name="defaultvalue">DefaultValue引数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadKeyValue(ByVal key As String, ByVal defaultvalue As String) As String Implements IApplicationSection.ReadKeyValue
        ' GetSetting returns defaultvalue when the key or section is absent, so options fall back
        ' to their default text without an error.
        Return GetSetting(strProduct, strSection, key, defaultvalue)
    End Function

    ''' <summary>
    ''' SaveSetting関数を用いて設定を保存する
    ''' </summary>
    ''' <param name="key">SettingKeyName引数</param>
    ''' <param name="value">Setting引数</param>
    ''' <remarks></remarks>
    Public Sub WriteKeyValue(ByVal key As String, ByVal value As String) Implements IApplicationSection.WriteKeyValue
        ' SaveSetting creates the section and key as needed and stores the value as text.
        SaveSetting(strProduct, strSection, key, value)
    End Sub

End Class
