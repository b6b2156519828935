' Grabs screen pixels with GDI BitBlt and returns them as GDI+ images. CaptureScreen takes an area
' code from its argument or from GlobalVar.Area and hands off to CaptureWindow for a whole window,
' or to CaptureRectArea for a rectangle of the desktop. Both capture methods run the same steps:
' get the window DC, create a matching memory DC and bitmap, select the bitmap, blit, restore the
' old object, release the DCs, then copy the handle into an Image and delete it. The two file
' methods wrap these captures and dispose the image after saving it.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Public Class ScreenCapture

    ' /// <summary>
    ' /// Helper class containing Gdi32 API functions
    ' /// </summary>
    Private Class GDI32

        ''' <summary>
        ''' Raster-operation code that makes BitBlt copy the source pixels to the destination
        ''' unchanged.
        ''' </summary>
        Public Shared SRCCOPY As Integer = &HCC0020 ' BitBlt dwRop parameter
        <DllImport("gdi32.dll")> _
        Public Shared Function BitBlt(ByVal hObject As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hObjectSource As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
        End Function
        <DllImport("gdi32.dll")> _
        Public Shared Function CreateCompatibleBitmap(ByVal hDC As IntPtr, ByVal nWidth As Integer, ByVal nHeight As Integer) As IntPtr
        End Function
        <DllImport("gdi32.dll")> _
        Public Shared Function CreateCompatibleDC(ByVal hDC As IntPtr) As IntPtr
        End Function
        <DllImport("gdi32.dll")> _
        Public Shared Function DeleteDC(ByVal hDC As IntPtr) As Boolean
        End Function
        <DllImport("gdi32.dll")> _
        Public Shared Function DeleteObject(ByVal hObject As IntPtr) As Boolean
        End Function
        <DllImport("gdi32.dll")> _
        Public Shared Function SelectObject(ByVal hDC As IntPtr, ByVal hObject As IntPtr) As IntPtr
        End Function


    End Class

    ' /// <summary>
    ' /// Helper class containing User32 API functions
    ' /// </summary>
    Private Class User32
        ''' <summary>
        ''' The fields must stay in the order left, top, right, bottom, because GetWindowRect and
        ''' GetClientRect fill this structure by its native layout through the ByRef argument.
        ''' </summary>
        Public Structure RECT
            Dim left As Integer
            Dim top As Integer
            Dim right As Integer
            Dim bottom As Integer
        End Structure

        <DllImport("user32.dll")> _
        Public Shared Function GetDesktopWindow() As IntPtr
        End Function
        <DllImport("user32.dll")> _
        Public Shared Function GetForegroundWindow() As IntPtr
        End Function
        <DllImport("user32.dll")> _
        Public Shared Function GetWindowDC(ByVal hWnd As IntPtr) As IntPtr
        End Function
        <DllImport("user32.dll")> _
        Public Shared Function ReleaseDC(ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As IntPtr
        End Function
        <DllImport("user32.dll")> _
        Public Shared Function GetWindowRect(ByVal hWnd As IntPtr, ByRef rect As User32.RECT) As IntPtr
        End Function
        <DllImport("user32.dll")> _
        Public Shared Function GetClientRect(ByVal hWnd As IntPtr, ByRef rect As User32.RECT) As IntPtr
        End Function
    End Class

    ' /// <summary>
    ' /// Captures the screen and returns it as an image
    ' /// </summary>
    ' /// <returns>Captured screen as image</returns>
    Public Function CaptureScreen(Optional ByVal theArea As Integer = 0) As Image
        ' An argument of 0, the default, means the stored area setting is used; any nonzero
        ' argument overrides it.
        If theArea = 0 Then
            theArea = GlobalVar.Area
        End If
        ' Code 1 captures the foreground window, 2 the whole desktop window and 3 the desktop
        ' rectangle in GlobalVar.imgRect; any other code falls through, and the method returns
        ' Nothing.
        Select Case theArea
            Case 1
                Return CaptureWindow(User32.GetForegroundWindow)
            Case 2
                Return CaptureWindow(User32.GetDesktopWindow)
            Case 3
                Return CaptureRectArea(User32.GetDesktopWindow, GlobalVar.imgRect)
        End Select
        Return Nothing
    End Function '  ' CaptureScreen

    ' /// <summary>
    ' /// Captures a rectangular area of the screen and returns it as an image
    ' /// </summary>
    ' /// <returns>Captured screen as image</returns>
    Public Function CaptureRectArea(ByVal handle As IntPtr, ByVal capRect As Rectangle) As Image


        Dim hBmp As IntPtr
        Dim hdcBitmap As IntPtr
        Dim hdcWindow As IntPtr = User32.GetWindowDC(handle)
        Dim hOld As IntPtr

        ' The memory DC and the bitmap are made compatible with the window DC, so they share its
        ' color format, and the bitmap is sized to the rectangle rather than to the screen.
        hdcBitmap = GDI32.CreateCompatibleDC(hdcWindow)
        hBmp = GDI32.CreateCompatibleBitmap(hdcWindow, capRect.Width, capRect.Height)

        ' The memory DC can only draw into a bitmap once the bitmap is selected into it; hOld
        ' keeps the previous object so it can be put back before the DC is deleted.
        hOld = GDI32.SelectObject(hdcBitmap, hBmp)
        ' capRect.X and Y are the source offset within the window DC. For example, capRect (100,
        ' 50, 300, 200) copies desktop pixels x 100 to 399 and y 50 to 249 into the bitmap
        ' starting at its origin.
        GDI32.BitBlt(hdcBitmap, 0, 0, capRect.Width, capRect.Height, hdcWindow, capRect.X, capRect.Y, GDI32.SRCCOPY)
        ' Restoring the old object detaches hBmp from the memory DC, so deleting the DC leaves the
        ' bitmap intact for FromHbitmap below.
        GDI32.SelectObject(hdcBitmap, hOld)
        GDI32.DeleteDC(hdcBitmap)
        User32.ReleaseDC(handle, hdcWindow)

        ' FromHbitmap copies the pixels into a GDI+ bitmap, so the GDI handle can be deleted right
        ' afterwards while the Image stays valid; the caller owns the returned Image.
        Dim img As Image = Image.FromHbitmap(hBmp)
        GDI32.DeleteObject(hBmp)

        Return img
    End Function '  ' CaptureRectArea

    ' /// <summary>
    ' /// Captures a screen shot of a specific window and returns it as an image
    ' /// </summary>
    Public Function CaptureWindow(ByVal handle As IntPtr) As Image
        Dim hBmp As IntPtr
        Dim hdcBitmap As IntPtr
        ' GetWindowDC covers the whole window, frame included, so its origin is the window's
        ' top-left corner and the blit below starts at 0, 0.
        Dim hdcWindow As IntPtr = User32.GetWindowDC(handle)

        Dim rc As New User32.RECT
        User32.GetWindowRect(handle, rc)

        ' GetWindowRect gives screen coordinates, so the size is the difference between the edges;
        ' for example, left 10 and right 810 give a width of 800.
        Dim width As Integer = rc.right - rc.left
        Dim height As Integer = rc.bottom - rc.top


        hdcBitmap = GDI32.CreateCompatibleDC(hdcWindow)

        hBmp = GDI32.CreateCompatibleBitmap(hdcWindow, width, height)
        Dim hOld As IntPtr = GDI32.SelectObject(hdcBitmap, hBmp)
        GDI32.BitBlt(hdcBitmap, 0, 0, width, height, hdcWindow, 0, 0, GDI32.SRCCOPY)
        GDI32.SelectObject(hdcBitmap, hOld)
        GDI32.DeleteDC(hdcBitmap)
        User32.ReleaseDC(handle, hdcWindow)
        Dim img As Image = Image.FromHbitmap(hBmp)
        GDI32.DeleteObject(hBmp)
        Return img
    End Function  '  ' CaptureWindow

    ' /// <summary>
    ' /// Captures a screen shot of a specific window, and saves it to a file
    ' /// </summary>
    Public Sub CaptureWindowToFile(ByVal handle As IntPtr, ByVal filename As String, ByVal format As ImageFormat)
        ' The image is disposed right after saving, so its GDI+ memory is released at once rather
        ' than when the object is finalized.
        Dim img As Image = CaptureWindow(handle)
        img.Save(filename, format)
        img.Dispose()
    End Sub '  ' CaptureWindowToFile

    ' /// <summary>
    ' /// Captures a screen shot of the entire desktop, and saves it to a file
    ' /// </summary>
    Public Sub CaptureScreenToFile(ByVal filename As String, ByVal format As ImageFormat)
        ' Passing 0 makes CaptureScreen use GlobalVar.Area, so this saves whichever area is
        ' configured; that is the full desktop only when the setting is 2.
        Dim img As Image = CaptureScreen(0)
        img.Save(filename, format)
        img.Dispose()
    End Sub '  ' CaptureScreenToFile

End Class
