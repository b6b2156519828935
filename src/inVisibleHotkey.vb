''' <summary>
''' Never shown: owns the global hotkey, whose press starts an area capture.
''' </summary>
Public Class inVisibleHotkey
    Inherits System.Windows.Forms.Form

    Private Const WM_HOTKEY As Integer = &H312

    Private Declare Function RegisterHotKey Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal id As Integer, ByVal fsModifiers As Integer, ByVal vk As Integer) As Boolean
    Private Declare Function UnregisterHotKey Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal id As Integer) As Boolean

    Public Sub Hotkey_Load()
        ' Id 0 is the same one hotkey_unload frees; the _reg copies then hold the pair just
        ' registered.
        RegisterHotKey(Me.Handle, 0, hotfsModifiers, hotVkey)
        hotfsModifiers_reg = hotfsModifiers
        hotVkey_reg = hotVkey
    End Sub

    Public Sub hotkey_unload()
        UnregisterHotKey(Me.Handle, 0)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Only id 0 is registered on this window, so any WM_HOTKEY here starts a capture; every
        ' message still goes on to the base handler.
        If m.Msg = WM_HOTKEY Then
            inVisibleCapWin.PrepareCap()
        End If
        MyBase.WndProc(m)
    End Sub

End Class
