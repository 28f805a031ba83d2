Imports net.talnotra.UserOption

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Works on the real current-user registry; test parallelization is turned off for the assembly
''' because the tests share the same keys.
''' </summary>
Public Class UserOptionTests
    Implements IDisposable

    ''' <summary>
    ''' Built for each test under Software\talnotraTests\UserOption. Its values land in the "Option"
    ''' subkey, which is the default path used by Stored.
    ''' </summary>
    Private section As IApplicationSection = New CurrentUserApplicationSection("talnotraTests", "UserOption")

    ''' <summary>
    ''' Nothing means the value is absent; the key itself must exist, because the result of
    ''' OpenSubKey is used directly.
    ''' </summary>
    Private Shared Function Stored(ByVal name As String, Optional ByVal path As String = "Software\talnotraTests\UserOption\Option") As Object
        Return Registry.CurrentUser.OpenSubKey(path).GetValue(name)
    End Function

    ''' <summary>
    ''' Also removes talnotraTests2, which only the company-change test creates. The False argument
    ''' keeps a missing tree from throwing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Registry.CurrentUser.DeleteSubKeyTree("Software\talnotraTests", False)
        Registry.CurrentUser.DeleteSubKeyTree("Software\talnotraTests2", False)
    End Sub

    ''' <summary>
    ''' The default 7 shows before anything is stored, and the second instance reading 42 proves
    ''' that values load at construction.
    ''' </summary>
    <Fact> Public Sub IntegerOptionLoadsSavesAndResets()
        Dim opt As New IntegerOption(section, "Count", 0, 100, 7)
        Assert.Equal(7, opt.Value)
        opt.Value = 42
        opt.SaveSetting()
        Assert.Equal("42", Stored("Count"))
        Assert.Equal(42, New IntegerOption(section, "Count", 0, 100, 7).Value)
        opt.ResetSetting()
        opt.SaveSetting()
        Assert.Equal("7", Stored("Count"))
    End Sub

    <Fact> Public Sub BooleanOptionLoadsSavesAndResets()
        Dim opt As New BooleanOption(section, "Flag", True)
        Assert.True(opt.Value)
        opt.Value = False
        opt.SaveSetting()
        Assert.Equal("False", Stored("Flag"))
        Assert.False(New BooleanOption(section, "Flag", True).Value)
        opt.ResetSetting()
        opt.SaveSetting()
        Assert.Equal("True", Stored("Flag"))
    End Sub

    ''' <summary>
    ''' One option name is stored as four values with the suffixes _LEFT, _TOP, _WIDTH and _HEIGHT.
    ''' </summary>
    <Fact> Public Sub WindowBoundsOptionIsFourEntriesThatLoadSaveAndReset()
        Dim opt As New WindowBoundsOption(section, "Main", New Rectangle(10, 20, 300, 200))
        Assert.Equal(New Rectangle(10, 20, 300, 200), opt.Value)
        opt.Value = New Rectangle(5, 6, 400, 300)
        opt.SaveSetting()
        Assert.Equal({"5", "6", "400", "300"}, {Stored("Main_LEFT"), Stored("Main_TOP"), Stored("Main_WIDTH"), Stored("Main_HEIGHT")})
        Assert.Equal(New Rectangle(5, 6, 400, 300), New WindowBoundsOption(section, "Main", New Rectangle(10, 20, 300, 200)).Value)
        opt.ResetSetting()
        opt.SaveSetting()
        Assert.Equal("300", Stored("Main_WIDTH"))
        Assert.Equal(New Rectangle(10, 20, 300, 200), opt.Value)
    End Sub

    ''' <summary>
    ''' ReadKeyValue returns the given default for a name that was never written.
    ''' </summary>
    <Fact> Public Sub CurrentUserSectionStoresAndReadsBack()
        section.WriteKeyValue("Name", "value")
        Assert.Equal("value", section.ReadKeyValue("Name", "default"))
        Assert.Equal("default", section.ReadKeyValue("Missing", "default"))
        Assert.Equal("value", Stored("Name"))
    End Sub

    ''' <summary>
    ''' Needs write access to HKEY_LOCAL_MACHINE. Cleanup is in Finally because Dispose only clears
    ''' current-user keys.
    ''' </summary>
    <Fact> Public Sub LocalMachineSectionStoresAndReadsBack()
        Dim machine As New LocalMachineApplicationSection("talnotraTests", "UserOption")
        Try
            machine.WriteKeyValue("Name", "value")
            Assert.Equal("value", machine.ReadKeyValue("Name", "default"))
            Assert.Equal("value", Registry.LocalMachine.OpenSubKey("Software\talnotraTests\UserOption\Option").GetValue("Name"))
        Finally
            Registry.LocalMachine.DeleteSubKeyTree("Software\talnotraTests", False)
        End Try
    End Sub

    ''' <summary>
    ''' The VB section keeps its values under the given name as the app, with "Option" as the
    ''' section. DeleteSetting removes the whole app.
    ''' </summary>
    <Fact> Public Sub VBSectionStoresAndReadsBack()
        Dim vb As New VBApplicationSection("talnotraTests")
        Try
            vb.WriteKeyValue("Name", "value")
            Assert.Equal("value", vb.ReadKeyValue("Name", "default"))
            Assert.Equal("value", GetSetting("talnotraTests", "Option", "Name"))
        Finally
            DeleteSetting("talnotraTests")
        End Try
    End Sub

    ''' <summary>
    ''' "abc" does not parse, 11 is over Level's maximum of 10, "maybe" is not a Boolean, and width
    ''' 50 is below the 100 minimum. Each falls back at construction and is written back without
    ''' SaveSetting.
    ''' </summary>
    <Fact> Public Sub TextThatDoesNotParseOrBreaksALimitFallsBackToTheDefaultAndIsWrittenBack()
        section.WriteKeyValue("Count", "abc")
        section.WriteKeyValue("Level", "11")
        section.WriteKeyValue("Flag", "maybe")
        section.WriteKeyValue("Main_WIDTH", "50")
        Assert.Equal(7, New IntegerOption(section, "Count", 0, 100, 7).Value)
        Assert.Equal("7", Stored("Count"))
        Assert.Equal(5, New IntegerOption(section, "Level", 0, 10, 5).Value)
        Assert.Equal("5", Stored("Level"))
        Assert.True(New BooleanOption(section, "Flag", True).Value)
        Assert.Equal("True", Stored("Flag"))
        ' Only the width is bad, yet the whole rectangle becomes the default and the stored width
        ' returns to 300.
        Dim bounds As New WindowBoundsOption(section, "Main", New Size(100, 100), WindowBoundsOption.LIMITWAY.MINI, New Rectangle(10, 20, 300, 200))
        Assert.Equal(New Rectangle(10, 20, 300, 200), bounds.Value)
        Assert.Equal("300", Stored("Main_WIDTH"))
    End Sub

    ''' <summary>
    ''' Both ends of a limit are accepted. A value outside throws ApplicationException and keeps the
    ''' last good value, here 10.
    ''' </summary>
    <Fact> Public Sub LimitsAreInclusive()
        Dim opt As New IntegerOption(section, "Level", 1, 10, 5)
        opt.Value = 1
        opt.Value = 10
        Assert.Throws(Of ApplicationException)(Sub() opt.Value = 0)
        Assert.Throws(Of ApplicationException)(Sub() opt.Value = 11)
        Assert.Equal(10, opt.Value)
        ' Width and height are checked against 100x100 and 400x300 on their own: width 99 fails,
        ' and height 301 fails.
        Dim bounds As New WindowBoundsOption(section, "Main", New Size(100, 100), New Size(400, 300), New Rectangle(0, 0, 200, 200))
        bounds.Value = New Rectangle(0, 0, 100, 100)
        bounds.Value = New Rectangle(0, 0, 400, 300)
        Assert.Throws(Of ApplicationException)(Sub() bounds.Value = New Rectangle(0, 0, 99, 200))
        Assert.Throws(Of ApplicationException)(Sub() bounds.Value = New Rectangle(0, 0, 200, 301))
        Assert.Equal(New Rectangle(0, 0, 400, 300), bounds.Value)
    End Sub

    ''' <summary>
    ''' The values never change from their defaults, so the first saves write nothing. Setting
    ''' WriteInValueChangedOnly to False makes SaveSetting write the current value anyway.
    ''' </summary>
    <Fact> Public Sub SaveWritesOnlyAChangedValueUnlessWriteInValueChangedOnlyIsFalse()
        Dim count As New IntegerOption(section, "Count", 0, 100, 7)
        Dim flag As New BooleanOption(section, "Flag", True)
        Dim bounds As New WindowBoundsOption(section, "Main", New Rectangle(10, 20, 300, 200))
        count.SaveSetting()
        flag.SaveSetting()
        bounds.SaveSetting()
        Assert.Null(Stored("Count"))
        Assert.Null(Stored("Flag"))
        Assert.Null(Stored("Main_LEFT"))
        count.WriteInValueChangedOnly = False
        flag.WriteInValueChangedOnly = False
        bounds.WriteInValueChangedOnly = False
        count.SaveSetting()
        flag.SaveSetting()
        bounds.SaveSetting()
        Assert.Equal("7", Stored("Count"))
        Assert.Equal("True", Stored("Flag"))
        Assert.Equal("10", Stored("Main_LEFT"))
    End Sub

    ''' <summary>
    ''' Company, Product and Section form the path on each access, so a change redirects later reads
    ''' and writes, while "first" stays at the old path.
    ''' </summary>
    <Fact> Public Sub ChangingCompanyProductOrSectionMovesLaterReadsAndWrites()
        section.WriteKeyValue("Name", "first")
        section.Section = "Other"
        ' The "Other" section has no Name yet, so the given default comes back.
        Assert.Equal("none", section.ReadKeyValue("Name", "none"))
        section.WriteKeyValue("Name", "second")
        Assert.Equal("second", Stored("Name", "Software\talnotraTests\UserOption\Other"))
        section.Product = "UserOption2"
        section.WriteKeyValue("Name", "third")
        Assert.Equal("third", Stored("Name", "Software\talnotraTests\UserOption2\Other"))
        section.Company = "talnotraTests2"
        section.WriteKeyValue("Name", "fourth")
        Assert.Equal("fourth", Stored("Name", "Software\talnotraTests2\UserOption2\Other"))
        Assert.Equal("first", Stored("Name"))
    End Sub

End Class
