''' <summary>
''' ログイン中のユーザレジストリに書き込むクラス
''' </summary>
''' <remarks></remarks>
Public Class CurrentUserApplicationSection
    Inherits RegistryApplicationSectionBase

    ''' <summary>
    ''' ログイン中のユーザ
    ''' </summary>
    ''' <param name="company">会社名</param>
    ''' <param name="product">製品名</param>
    ''' <param name="section">項目名</param>
    ''' <remarks></remarks>
    Sub New(ByVal company As String, ByVal product As String, Optional ByVal section As String = "Option")
        MyBase.New(company, product, section)
    End Sub

    Protected Overrides Sub refreshRegistryKey()
        ' CreateSubKey opens each level and creates any missing one, giving
        ' HKEY_CURRENT_USER\Software\company\product\section for the current user.
        myRegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\" & strCompany & "\" & strProduct & "\" & strSection)
    End Sub
End Class
