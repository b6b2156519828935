''' <summary>
''' Module-wide state shared by the forms: the output folder, file prefix and extension, the hotkey
''' wanted and the one last registered, and the capture area.
''' </summary>
Module GlobalVar
    Public Startup_path As String
    Public Dir_Path As String
    Public Prefix_fn As String
    Public Subfix_fn As String
    Public hotfsModifiers As Integer
    Public hotVkey As Integer
    Public hotfsModifiers_reg As Integer
    Public hotVkey_reg As Integer
    Public Area As Integer
    Public Scr_num As Integer
    Public imgRect As Rectangle

    ' The rectangle between two corners, whichever way the mouse was dragged.
    Public Function makeRectangle(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer) As Rectangle
        ' Corners (300, 620) and (180, 550) give X 180, Y 550, width 120 and height 70; equal
        ' corners give a zero-size rectangle.
        Return New Rectangle(Math.Min(x1, x2), Math.Min(y1, y2), Math.Abs(x2 - x1), Math.Abs(y2 - y1))
    End Function
End Module
