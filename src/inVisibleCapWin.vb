''' <summary>
''' Lets the user drag out a screen rectangle to capture. PrepareCap shows the form on top and
''' records whether the hotkey started it. A mouse press stores the cursor position, moves recompute
''' drawRect and repaint its outline, and releasing closes the form. It then takes the next file
''' name and passes drawRect through imgRect to Form1.Cap_screen. Only a capture not started from
''' the hotkey also calls Form1.waitForCapFinished.
''' </summary>
Public Class inVisibleCapWin

    Private start As Boolean = False
    Private startX As Integer
    Private startY As Integer
    Private FromHotkey As Boolean
    Private drawRect As Rectangle

    Public Sub PrepareCap(Optional ByVal isFromHotkey As Boolean = True)
        FromHotkey = isFromHotkey
        Me.Visible = True
        Me.TopMost = True
        Me.Activate()
    End Sub

    Public Sub FinishCap()
        Me.TopMost = False
        Me.Visible = False
        Me.Close()

        If Not FromHotkey Then
            Form1.waitForCapFinished()
        End If
    End Sub

    ' === Events ===
    Private Sub inVisibleCapWin_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        start = True
        Dim onePoint As Point
        ' Cursor.Position is in screen coordinates, unlike e.Location, which is relative to this
        ' form.
        onePoint = Cursor.Position
        startX = onePoint.X
        startY = onePoint.Y

    End Sub

    Private Sub inVisibleCapWin_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Dim anotherpoint As Point
        If start Then
            anotherpoint = Cursor.Position
            drawRect = makeRectangle(startX, startY, anotherpoint.X, anotherpoint.Y)
            ' The whole client area is invalidated so the previous outline is erased, not just the
            ' new one redrawn.
            Call Me.Invalidate(New Rectangle(0, 0, Me.Width, Me.Height))
            Call Me.Invalidate(drawRect)
        End If
    End Sub

    Private Sub inVisibleCapWin_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        start = False

        Call FinishCap()

        Dim File_name As String
        ' The shared Scr_num counter advances here, so the next capture continues the numbering.
        File_name = makeup_Filename(Scr_num, Dir_Path, Prefix_fn, Subfix_fn)
        imgRect = drawRect
        Call Form1.Cap_screen(File_name, Subfix_fn)

    End Sub

    Private Sub inVisibleCapWin_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim tmpPen As Pen
        tmpPen = New Pen(Color.Black, 2)
        e.Graphics.DrawRectangle(tmpPen, drawRect)
        tmpPen.Dispose()
    End Sub

End Class
