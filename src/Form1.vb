''' <summary>
''' Main window of the capture tool: on load it finds the startup folder, writes default settings
''' when none exist, reads config.set into the shared settings and registers the global hotkey.
''' Button1 hides the window and starts an area capture through inVisibleCapWin.PrepareCap, and
''' waitForCapFinished shows the window again. Button2 opens the options dialog modally. Cap_screen
''' turns an extension into a GDI+ image format and lets ScreenCapture save the capture to the named
''' file.
''' </summary>
Public Class Form1

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Startup_path comes first, so the defaults and the config file are found beside the
        ' program. The hotkey is registered once the settings are loaded.
        Call get_Startup_path()

        load_default_if_needed()

        get_Config(Startup_path + "config.set")

        Call inVisibleHotkey.Hotkey_Load()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Hide()
        inVisibleCapWin.PrepareCap(False)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        optionsetup.ShowDialog()
    End Sub

    Public Sub waitForCapFinished()
        Me.Show()
    End Sub

    Public Sub Cap_screen(ByVal File_name As String, ByVal Subfix_fn As String)
        Dim theFormat As Imaging.ImageFormat
        Select Case Subfix_fn
            Case "bmp"
                theFormat = Imaging.ImageFormat.Bmp
            Case "gif"
                theFormat = Imaging.ImageFormat.Gif
            Case "png"
                theFormat = Imaging.ImageFormat.Png
            Case "tif"
                theFormat = Imaging.ImageFormat.Tiff
            ' Any extension not listed above, "jpg" included, is saved as JPEG.
            Case Else
                theFormat = Imaging.ImageFormat.Jpeg
        End Select

        Dim sc As New ScreenCapture
        sc.CaptureScreenToFile(File_name, theFormat)
    End Sub

End Class
