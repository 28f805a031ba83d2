Imports net.talnotra.UserOption

''' <summary>
''' KURERUの設定値(HKEY_CURRENT_USER\Software\talnotra\ScreenSaverKURERU\Option)
''' </summary>
''' <remarks></remarks>
Module OptionModule
    ' The option constructors take the section ByRef, so it is held as the interface type.
    Private appSection As IApplicationSection = New CurrentUserApplicationSection("talnotra", "ScreenSaverKURERU")

    '暗さ(0～10)
    Public optDarkness As New IntegerOption(appSection, "Darkness", 0, 10, 5)
    '徐々に暗くする
    Public optSmooth As New BooleanOption(appSection, "Smooth", True)
    'Ctrlキーだけでは終了しない
    Public optWithoutControlKey As New BooleanOption(appSection, "WithoutControlKey", False)
End Module
