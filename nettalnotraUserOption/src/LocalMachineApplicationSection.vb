''' <summary>
''' 全ユーザ対象のレジストリを操作するクラス
''' </summary>
''' <remarks></remarks>
Public Class LocalMachineApplicationSection
    Inherits RegistryApplicationSectionBase

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="company">会社名</param>
    ''' <param name="product">製品名</param>
    ''' <param name="section">項目名</param>
    ''' <remarks></remarks>
    Sub New(ByVal company As String, ByVal product As String, Optional ByVal section As String = "Option")
        MyBase.New(company, product, section)
    End Sub

    Protected Overrides Sub refreshRegistryKey()
        ' This is the same path under HKEY_LOCAL_MACHINE, shared by every user. Creating or
        ' writing it needs write access to the machine-wide hive.
        myRegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\" & strCompany & "\" & strProduct & "\" & strSection)
    End Sub
End Class
