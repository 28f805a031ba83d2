' Base form for a Windows screen saver that picks its mode from the command line when it loads.
' checkCommandOption sets the mode flags, and Start then branches on them. Settings mode raises
' LoadOptionForm so a handler can assign frmOption, shows it modally, then exits. Preview mode
' makes the form a child window of the host handle given after /p. Full-screen mode hides the
' cursor, covers every monitor and closes on input. Derived code hooks StartScreenSave, which gets
' True for preview and is raised before the form is shown.
Imports System.Runtime.InteropServices

Public Class ScreenSaverFormBase

#Region "設定"
    ''' <summary>
    ''' Mirrors the Win32 RECT layout; the field order must stay Left, Top, Right, Bottom for
    ''' GetWindowRect to fill it correctly.
    ''' </summary>
    Public Structure RECT
        Public Left As Int32
        Public Top As Int32
        Public Right As Int32
        Public Bottom As Int32
    End Structure
    Public Event LoadOptionForm()
    Public Event StartScreenSave(ByVal preview As Boolean)

    ''' <summary>
    ''' The first mouse move only records a baseline point; intMouseMoveLatitude is the pixel
    ''' tolerance per axis beyond it.
    ''' </summary>
    Protected blnMouseMoveFirst As Boolean = True
    Protected pointMouse As Point
    Protected intMouseMoveLatitude As Integer = 10

    Protected blnPreview As Boolean = False
    Protected intptrPreview As IntPtr
    Protected blnOption As Boolean = False
    Protected frmOption As Form = Nothing
    Protected intptrScreenProperties As IntPtr
    Protected blnByScreenProperties As Boolean = False

    ' APIのデクレアステートメント
    Public Declare Function GetWindowRect Lib "user32" Alias "GetWindowRect" (ByVal hwnd As IntPtr, ByRef lpRect As RECT) As Int32
    Public Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As IntPtr, ByVal nIndex As Int32) As Int32
    Public Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hwnd As IntPtr, ByVal nIndex As Int32, ByVal dwNewLong As Int32) As Int32
    Public Declare Function SetParent Lib "user32" Alias "SetParent" (ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As Int32

    ' 定数
    Public Const GWL_STYLE As Integer = (-16)
    ''' <summary>
    ''' OR-ed into the existing style in SetPreviewBoundsAndParent so the form can live inside the
    ''' preview host window.
    ''' </summary>
    Public Const WS_CHILD As Integer = &H40000000

#End Region

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

#Region "初期化／起動"
    Public Overridable Sub Start()
        Me.Hide()
        checkCommandOption()
        ' Opacity 0 keeps the base form unseen while the dialog runs; the process exits afterwards
        ' whether or not a handler supplied a form.
        If blnOption Then
            Me.Opacity = 0
            RaiseEvent LoadOptionForm()
            If Not frmOption Is Nothing Then
                frmOption.ShowDialog()
            End If
            Application.Exit()
        ElseIf blnPreview Then
            StartPreview(intptrPreview)
        Else
            ' Returns False when another process of the same name is already running, so a second
            ' full-screen instance ends at once.
            If IfInstanceClose() Then
                StartScreenSaver()
            Else
                Application.Exit()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Styles are set before re-parenting, and the event is raised before Show so handlers can
    ''' prepare drawing while the form is still hidden.
    ''' </summary>
    Protected Overridable Sub StartPreview(ByRef PreviewHandle As IntPtr)
        Me.Hide()
        SetStyleProperties()
        SetPreviewBoundsAndParent(PreviewHandle)
        RaiseEvent StartScreenSave(True)
        Me.Show()
    End Sub

    Protected Overridable Sub StartScreenSaver()
        Me.Hide()
        SetStyleProperties()
        Me.TopMost = True
        SetCursorUnvisible()
        ' Spans the union of all monitors, e.g. screens at (-1920,0,1920,1080) and (0,0,1920,1080)
        ' give X=-1920, Y=0, width 3840, height 1080.
        SetFullDesktopBounds()

        AddMouseEventHandler(Me)
        AddKeyEventHandler(Me)

        RaiseEvent StartScreenSave(False)
        Me.Show()
    End Sub

#End Region

    Protected Sub SetCursorUnvisible()
        Dim myAsm As System.Reflection.Assembly
        ' Both the assembly name and the resource name must match what is embedded, or no cursor
        ' stream is found.
        myAsm = System.Reflection.Assembly.Load("ScreenSaverBase")
        Me.Cursor = New System.Windows.Forms.Cursor(myAsm.GetManifestResourceStream("net.talnotra.ScreenSaver.unvisible.cur"))
    End Sub

    Protected Overridable Sub SetStyleProperties()
        Me.ShowInTaskbar = False
        Me.FormBorderStyle = FormBorderStyle.None
        ' KeyPreview lets the form's KeyDown fire even when a child control has focus.
        Me.KeyPreview = True
    End Sub

    Protected Sub SetFullDesktopBounds()
        Dim blnfirst As Boolean = True
        Dim desktopRect As Rectangle
        For Each scrn As Screen In Screen.AllScreens()
            If blnfirst Then
                desktopRect = scrn.Bounds
                blnfirst = False
            Else
                desktopRect = Rectangle.Union(desktopRect, scrn.Bounds)
            End If
        Next
        Me.SetDesktopBounds(desktopRect.X, desktopRect.Y, desktopRect.Width, desktopRect.Height)
    End Sub

    Protected Sub SetPreviewBoundsAndParent(ByRef intptrPreview As IntPtr)
        Dim previewRect As New RECT
        Dim intStyle As Int32

        GetWindowRect(intptrPreview, previewRect)
        ' Width and height come from the edge differences, e.g. Left 10 and Right 162 give width
        ' 152; location 0,0 is then relative to the new parent.
        Me.Size = New Size(previewRect.Right - previewRect.Left, previewRect.Bottom - previewRect.Top)
        Me.Location = New Point(0, 0)

        intStyle = GetWindowLong(Me.Handle, GWL_STYLE)
        ' OR keeps every existing style bit and only adds WS_CHILD.
        SetWindowLong(Me.Handle, GWL_STYLE, intStyle Or WS_CHILD)

        SetParent(Me.Handle, intptrPreview)
    End Sub

    Protected Overridable Sub AddMouseEventHandler(ByRef mousemovecontrol As Control)
        Try
            ' Only the form itself is passed here; child controls raise their own mouse events, so
            ' overrides can pass them in too. Any exception is swallowed.
            AddHandler mousemovecontrol.MouseMove, AddressOf handleControl_MouseMove
            AddHandler mousemovecontrol.Click, AddressOf handleControl_Click
        Catch ex As Exception
            'ここでエラー
        Finally
        End Try
    End Sub

    Protected Overridable Sub AddKeyEventHandler(ByRef keycontrol As Control)
        Try
            AddHandler keycontrol.KeyDown, AddressOf handleControl_KeyDown
        Catch ex As Exception
            'ここでエラー
        Finally
        End Try
    End Sub

    Protected Overridable Sub handleControl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If blnMouseMoveFirst = True Then
            pointMouse = New Point(e.X, e.Y)
            blnMouseMoveFirst = False
        Else
            ' With a baseline of (100,100), a move to (105,111) closes the form (11 > 10), while
            ' (110,110) does not, because 10 is not greater than 10.
            If Math.Abs(pointMouse.X - e.X) > intMouseMoveLatitude OrElse _
               Math.Abs(pointMouse.Y - e.Y) > intMouseMoveLatitude Then
                Me.Close()
            End If
        End If
    End Sub

    Protected Overridable Sub handleControl_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Protected Overridable Sub handleControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Me.Close()
    End Sub

    Public Sub checkCommandOption()
        Dim scr As Boolean = False
        Dim bln_ptr As Boolean = False
        ' The first element is the program path, which matches no case. The token after /p is read
        ' as the host handle, and a failed conversion turns preview off.
        For Each strCmd As String In System.Environment.GetCommandLineArgs()
            If bln_ptr Then
                Try
                    intptrPreview = CInt(strCmd)
                Catch ex As Exception
                    blnPreview = False
                End Try
                bln_ptr = False
            Else
                Select Case strCmd.ToLower
                    Case "/p"
                        blnPreview = True
                        bln_ptr = True
                    Case "/c"
                        blnOption = True
                    Case "/s"
                        scr = True
                End Select
            End If
        Next
        ' /c wins over /p; with neither /p nor /s present, for example no arguments at all,
        ' settings mode is chosen.
        If blnPreview And blnOption Then blnPreview = False
        If Not blnPreview And Not scr Then
            blnOption = True
        End If
    End Sub

    Protected Function IfInstanceClose() As Boolean
        ' The list includes the current process, so an upper bound above 0 means at least two
        ' running instances.
        If UBound(System.Diagnostics.Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
            Application.Exit()
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Each call builds a new Bitmap from the embedded image, so the caller owns it.
    ''' </summary>
    Protected Function getPreviewBackscreen() As Bitmap
        Dim myAsm As System.Reflection.Assembly
        myAsm = System.Reflection.Assembly.Load("ScreenSaverBase")

        Return New Bitmap(myAsm.GetManifestResourceStream("net.talnotra.ScreenSaver.PreviewXPBlue.png"))
    End Function

    Private Sub ScreenSaverFormBase_Load(ByVal sender As Object, _
                                         ByVal e As System.EventArgs) Handles MyBase.Load

        ' In the designer only the styling runs, so the designer-hosted form is never hidden and
        ' the command line is never parsed.
        If Not Me.DesignMode Then
            Start()
        Else
            SetStyleProperties()
        End If
    End Sub

End Class
