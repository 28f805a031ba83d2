Imports System.IO
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' The program started as its own process on the test display, driven with xdotool.
''' </summary>
Public Class KURERUTests
    Implements IDisposable

    ''' <summary>
    ''' Four directories above the test binaries is the root under which both the program and the
    ''' preview-pane stub are found.
    ''' </summary>
    Private Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
    ''' <summary>
    ''' Quoted because Start joins its arguments with spaces, and the quotes keep a path that
    ''' contains spaces together as one argument.
    ''' </summary>
    Private Shared ReadOnly Exe As String = """" & Path.Combine(Root, "nettalnotraScreenSaverKURERU", "src", "bin", "Debug", "net48", "nettalnotraScreenSaverKURERU.exe") & """"
    ''' <summary>
    ''' This is the key the program's OptionModule uses: company and product, then the "Option"
    ''' section.
    ''' </summary>
    Private Const OptionKey As String = "Software\talnotra\ScreenSaverKURERU\Option"

    ''' <summary>
    ''' A full-screen white window owned by the test process; it gives the saver a known picture to
    ''' darken.
    ''' </summary>
    Private light As Form
    ''' <summary>
    ''' Every process launched through Start, so Dispose can end any that a test left running.
    ''' </summary>
    Private started As New List(Of Process)

    ''' <summary>
    ''' Waits up to 5 seconds for each process to exit, then deletes the whole product key so values
    ''' from one test's SetOptions or dialog do not carry into the next.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p As Process In started
            ' SIGTERM, so that the preview pane ends the saver it started.
            If Not p.HasExited Then Process.Start("kill", p.Id.ToString()).WaitForExit()
            p.WaitForExit(5000)
        Next
        If light IsNot Nothing Then light.Dispose()
        Registry.CurrentUser.DeleteSubKeyTree("Software\talnotra\ScreenSaverKURERU", False)
    End Sub

    Private Function Start(ByVal file As String, ByVal ParamArray args() As String) As Process
        ' Runs the file directly rather than through a shell, so the returned Process is the one
        ' that Dispose later ends.
        Dim p As Process = Process.Start(New ProcessStartInfo(file, String.Join(" ", args)) With {.UseShellExecute = False})
        started.Add(p)
        Return p
    End Function

    Private Shared Sub Xdo(ByVal args As String)
        Dim xdotool As Process = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Drains the output before waiting so that a full pipe cannot stall xdotool. For "search
        ' --sync" this blocks until the window appears.
        xdotool.StandardOutput.ReadToEnd()
        xdotool.WaitForExit()
    End Sub

    ''' <summary>
    ''' Writes each value as text, the form the library stores, and flushes so the program started
    ''' next reads them.
    ''' </summary>
    Private Shared Sub SetOptions(ByVal darkness As Integer, ByVal smooth As Boolean, ByVal withoutControlKey As Boolean)
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(OptionKey)
            key.SetValue("Darkness", darkness.ToString())
            key.SetValue("Smooth", smooth.ToString())
            key.SetValue("WithoutControlKey", withoutControlKey.ToString())
            key.Flush()
        End Using
    End Sub

    ''' <summary>
    ''' Returns the raw values in the order Darkness, Smooth, WithoutControlKey, matching the string
    ''' arrays the dialog test expects.
    ''' </summary>
    Private Shared Function Stored() As Object()
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(OptionKey)
            Return {key.GetValue("Darkness"), key.GetValue("Smooth"), key.GetValue("WithoutControlKey")}
        End Using
    End Function

    ''' <summary>
    ''' Samples the real display through a 1x1 bitmap, so it sees whichever window is on top at that
    ''' point.
    ''' </summary>
    Private Shared Function Pixel(ByVal x As Integer, ByVal y As Integer) As Color
        Using bmp As New Bitmap(1, 1)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.CopyFromScreen(x, y, 0, 0, New Size(1, 1))
            End Using
            Return bmp.GetPixel(0, 0)
        End Using
    End Function

    ' Polls while this process's own windows are kept painted.
    Private Shared Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        ' Gives up after 30 seconds and returns False to the Assert. DoEvents keeps the test's own
        ' white window painted while the thread polls.
        Dim until As DateTime = DateTime.Now.AddSeconds(30)
        Do
            Application.DoEvents()
            If condition() Then Return True
            Thread.Sleep(100)
        Loop While DateTime.Now < until
        Return False
    End Function

    ' Shows a white window of the test's own, then starts the saver with Darkness 10 and no fade:
    ' the middle of the screen turns from white to black.
    Private Function StartSaver(ByVal withoutControlKey As Boolean) As Process
        ' Darkness 10 with fading off, so the middle pixel is expected to reach exactly black.
        SetOptions(10, False, withoutControlKey)
        Dim middle As New Point(Screen.PrimaryScreen.Bounds.Width \ 2, Screen.PrimaryScreen.Bounds.Height \ 2)
        light = New Form With {.BackColor = Color.White, .FormBorderStyle = FormBorderStyle.None,
                               .StartPosition = FormStartPosition.Manual, .Bounds = Screen.PrimaryScreen.Bounds}
        light.Show()
        ' Waits until the white window is really shown, so the later change to black can only come
        ' from the saver.
        Assert.True(WaitFor(Function() Pixel(middle.X, middle.Y).ToArgb() = Color.White.ToArgb()))
        ' Parks the pointer at (500, 400) before the start; the movement tests measure their
        ' distances from this spot.
        Xdo("mousemove 500 400")
        Dim saver As Process = Start("mono", Exe, "/s")
        Assert.True(WaitFor(Function() Pixel(middle.X, middle.Y).ToArgb() = Color.Black.ToArgb()))
        Thread.Sleep(500)
        Return saver
    End Function

    <Fact> Public Sub DialogOkStoresTheValuesAndCancelLeavesThem()
        ' Starts Darkness at 3 so that two Right presses land on 5; Smooth True and
        ' WithoutControlKey False so that each space flips them to False and True.
        SetOptions(3, True, False)
        Xdo("mousemove 500 400")
        Dim dialog As Process = Start("mono", Exe, "/c")
        ' Blocks until a visible window whose name matches KURERU exists, so the keys reach the
        ' dialog.
        Xdo("search --sync --onlyvisible --name KURERU")
        Thread.Sleep(500)
        ' Darkness 3 -> 5, fade-in off, "Ctrl alone does not close" on, OK.
        Xdo("key Right Right Tab space Tab space Return")
        Assert.True(dialog.WaitForExit(20000))
        Assert.Equal({"5", "False", "True"}, Stored())

        ' Started without a switch, the program shows the same dialog. The edits below are
        ' cancelled with Escape, so the stored values must still be the ones from the OK run.
        dialog = Start("mono", Exe)
        Xdo("search --sync --onlyvisible --name KURERU")
        Thread.Sleep(500)
        Xdo("key Right Tab space Escape")
        Assert.True(dialog.WaitForExit(20000))
        Assert.Equal({"5", "False", "True"}, Stored())
    End Sub

    <Fact> Public Sub SaverDarkensTheDesktopAndAKeyClosesIt()
        Dim saver As Process = StartSaver(False)
        ' Any ordinary key ends the saver.
        Xdo("key a")
        Assert.True(saver.WaitForExit(10000))
    End Sub

    <Fact> Public Sub SaverClosesOnAMoveOfMoreThan10PixelsButNotOn5()
        Dim saver As Process = StartSaver(False)
        ' 5 pixels from the parked spot must not close the saver within 1.5 seconds; moving on to
        ' 520 is 20 pixels from the start, which is past 10.
        Xdo("mousemove 505 400")
        Assert.False(saver.WaitForExit(1500))
        Xdo("mousemove 520 400")
        Assert.True(saver.WaitForExit(10000))
    End Sub

    <Fact> Public Sub SaverClosesOnAClick()
        Dim saver As Process = StartSaver(False)
        ' A mouse click alone ends the saver.
        Xdo("click 1")
        Assert.True(saver.WaitForExit(10000))
    End Sub

    <Fact> Public Sub WithoutControlKeyALoneCtrlLeavesTheSaverAndAnotherKeyClosesIt()
        Dim saver As Process = StartSaver(True)
        ' With WithoutControlKey True, a lone Ctrl press is ignored, while "a" still closes the
        ' saver.
        Xdo("key ctrl")
        Assert.False(saver.WaitForExit(1500))
        Xdo("key a")
        Assert.True(saver.WaitForExit(10000))
    End Sub

    <Fact> Public Sub PreviewPaneShowsThePlaceholderDarkenedByTheStoredDarkness()
        ' Darkness 5 with fading off, so the placeholder is darkened at once.
        SetOptions(5, False, False)
        Xdo("mousemove 500 400")
        ' The stub is given "mono" and the program path as its arguments and shows the preview in
        ' a pane.
        Dim pane As Process = Start(Path.Combine(Root, "stubs", "bin", "preview-pane"), "mono", Exe)
        ' PreviewXPBlue is (58, 110, 165); Darkness 5 lays black over it at alpha 128.
        Dim expected() As Integer = {58 * 127 \ 255, 110 * 127 \ 255, 165 * 127 \ 255}
        ' The pane is 152x112 at (100, 100).
        For Each p As Point In {New Point(100, 100), New Point(176, 156), New Point(251, 211)}
            ' The points are the pane's first, middle and last pixels: 100+76=176, 100+56=156,
            ' 100+152-1=251, 100+112-1=211. Expected is (28, 54, 82), for example 58*127\255=28,
            ' where 127 is 255-128, and each channel may differ by up to 3.
            Assert.True(WaitFor(Function()
                                    Dim c As Color = Pixel(p.X, p.Y)
                                    Return Math.Abs(c.R - expected(0)) <= 3 AndAlso Math.Abs(c.G - expected(1)) <= 3 AndAlso Math.Abs(c.B - expected(2)) <= 3
                                End Function), "pixel " & p.ToString())
        Next
        ' The pointer moving over the pane and clicking it leaves the preview running.
        Xdo("mousemove 120 120 mousemove 200 180 click 1")
        ' Unlike the full-screen saver, the preview must still be running 1.5 seconds after the
        ' pointer moves and clicks.
        Assert.False(pane.WaitForExit(1500))
    End Sub

End Class
