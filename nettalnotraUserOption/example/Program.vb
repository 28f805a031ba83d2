Imports System.Drawing
Imports net.talnotra.UserOption

''' <summary>
''' UserOptionの使用例
''' UserOptionExample.exe &lt;user|machine|vb&gt; [Count=N] [Enabled=True|False] [Window=left,top,width,height] [reset]
''' </summary>
''' <remarks>指定した値を保存し、保存後の値を表示します</remarks>
Module Program

    Function Main(ByVal args() As String) As Integer
        ' The option constructors take the section ByRef, so it is held as the interface type.
        Dim appSection As IApplicationSection
        ' The first argument picks the store: the current-user registry, the local-machine
        ' registry, or VB's GetSetting store under the product name. Anything else, including no
        ' argument, prints the usage line and returns 2 before any option is built.
        Select Case If(args.Length > 0, args(0), "")
            Case "user"
                appSection = New CurrentUserApplicationSection("talnotra", "UserOptionExample")
            Case "machine"
                appSection = New LocalMachineApplicationSection("talnotra", "UserOptionExample")
            Case "vb"
                appSection = New VBApplicationSection("UserOptionExample")
            Case Else
                Console.WriteLine("usage: UserOptionExample <user|machine|vb> [Count=N] [Enabled=True|False] [Window=left,top,width,height] [reset]")
                Return 2
        End Select

        ' Each option loads its stored value when it is built. Per the tests, stored text that
        ' fails to parse or breaks a limit falls back to the default and is written back. Count
        ' allows 0 to 100 inclusive, and Window is held to the 100x100 size in the MINI way with a
        ' 300x200 default.
        Dim optCount As New IntegerOption(appSection, "Count", 0, 100, 0)
        Dim optEnabled As New BooleanOption(appSection, "Enabled", False)
        Dim optWindow As New WindowBoundsOption(appSection, "Window", New Size(100, 100), WindowBoundsOption.LIMITWAY.MINI, New Size(300, 200))

        For Each arg As String In args.Skip(1)
            ' An argument without "=" gives a one-element array, so "Count" alone makes pair(1)
            ' throw and the catch reports it. "Count=150" throws because it is over the limit.
            ' "reset" is the only case that ignores pair(1).
            Dim pair() As String = arg.Split("="c)
            Try
                Select Case pair(0)
                    Case "Count"
                        optCount.Value = CInt(pair(1))
                    Case "Enabled"
                        optEnabled.Value = CBool(pair(1))
                    Case "Window"
                        Dim n() As String = pair(1).Split(","c)
                        optWindow.Value = New Rectangle(CInt(n(0)), CInt(n(1)), CInt(n(2)), CInt(n(3)))
                    ' Arguments are handled left to right, so "Count=5 reset" ends with Count back
                    ' at 0, while "reset Count=5" keeps 5.
                    Case "reset"
                        optCount.ResetSetting()
                        optEnabled.ResetSetting()
                        optWindow.ResetSetting()
                    Case Else
                        Console.WriteLine(arg & ": 不明な引数です")
                End Select
            Catch ex As Exception
                ' The library refuses the value and keeps the old one.
                Console.WriteLine(arg & ": " & ex.Message)
            End Try
        Next

        ' Saves once, after every argument. Per the tests, an option whose value never changed is
        ' not written unless WriteInValueChangedOnly is False.
        optCount.SaveSetting()
        optEnabled.SaveSetting()
        optWindow.SaveSetting()
        Dim rect As Rectangle = optWindow.Value
        Console.WriteLine("Count=" & optCount.Value)
        Console.WriteLine("Enabled=" & optEnabled.Value)
        Console.WriteLine("Window=" & rect.Left & "," & rect.Top & "," & rect.Width & "," & rect.Height)
        Return 0
    End Function

End Module
