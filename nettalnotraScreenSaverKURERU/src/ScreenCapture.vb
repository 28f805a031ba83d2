''' <summary>
''' デスクトップ全体の画像を取得するクラス
''' </summary>
''' <remarks></remarks>
Public Class ScreenCapture

    ''' <summary>
    ''' すべてのスクリーンを合わせた範囲をコピーする
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>SetFullDesktopBoundsがフォームに与える範囲と同じです</remarks>
    Public Shared Function GetPicture() As Bitmap
        ' Starts from the primary screen and unions in every screen's bounds, so the Location can
        ' be negative when a monitor sits left of or above the primary.
        Dim desktopRect As Rectangle = Screen.PrimaryScreen.Bounds
        For Each scrn As Screen In Screen.AllScreens()
            desktopRect = Rectangle.Union(desktopRect, scrn.Bounds)
        Next
        Dim bmp As New Bitmap(desktopRect.Width, desktopRect.Height)
        Using g As Graphics = Graphics.FromImage(bmp)
            ' Copies from the combined rectangle's origin to the bitmap's (0,0), so bitmap pixel
            ' (0,0) is the top-left of the whole desktop.
            g.CopyFromScreen(desktopRect.Location, Point.Empty, desktopRect.Size)
        End Using
        Return bmp
    End Function

End Class
