<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs on an X display with the stand-ins of stubs/ mapped in (see README). The root window
''' shows Pattern, so that a capture can be checked pixel by pixel against the screen.
''' </summary>
Public Class CaptureMeTests
    Implements IDisposable

    ''' <summary>
    ''' The config.set beside the program, which each test writes or deletes before a form loads it;
    ''' Dispose removes it.
    ''' </summary>
    Private Shared ReadOnly Config As String = Path.Combine(Application.StartupPath, "config.set")
    Private Shared ReadOnly Sep As Char = Path.DirectorySeparatorChar
    ''' <summary>
    ''' A new random temp folder per test, since xUnit builds a new instance for each test; it is
    ''' not created here.
    ''' </summary>
    Private ReadOnly Shots As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    ''' <summary>
    ''' Gives each pixel a distinct colour while both coordinates stay below 4096: red and green are
    ''' the low bytes and blue packs the high parts, so (300, 620) gives red 44, green 108 and blue
    ''' 1*16+2 = 18.
    ''' </summary>
    Private Shared Function Pattern(ByVal x As Integer, ByVal y As Integer) As Color
        Return Color.FromArgb(x And 255, y And 255, (x >> 8) * 16 + (y >> 8))
    End Function

    ''' <summary>
    ''' Runs once before any test: paints Pattern over a screen-sized bitmap, saves it as PNG and
    ''' waits while the display program sets it on the root window.
    ''' </summary>
    Shared Sub New()
        Dim size As Size = Screen.PrimaryScreen.Bounds.Size
        Dim file As String = Path.Combine(Path.GetTempPath(), "captureme-pattern.png")
        Using bmp As New Bitmap(size.Width, size.Height)
            For x As Integer = 0 To size.Width - 1
                For y As Integer = 0 To size.Height - 1
                    bmp.SetPixel(x, y, Pattern(x, y))
                Next
            Next
            bmp.Save(file, Imaging.ImageFormat.Png)
        End Using
        Run("display", "-window root " & file)
    End Sub

    ''' <summary>
    ''' The hotkey is released and every open form closed, so the next test loads from scratch; the
    ''' config and shot folder go too.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        MyProject.Forms.inVisibleHotkey.hotkey_unload()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Close()
        Next
        File.Delete(Config)
        If Directory.Exists(Shots) Then Directory.Delete(Shots, True)
    End Sub

    Private Shared Sub Run(ByVal program As String, ByVal args As String)
        Diagnostics.Process.Start(program, args).WaitForExit()
    End Sub

    Private Sub WriteConfig(ByVal prefix As String, ByVal ext As String, ByVal vkey As Integer)
        File.WriteAllLines(Config, {"set1=" & Shots, "set2=" & prefix, "set3=" & ext, "set4=" & vkey})
    End Sub

    ''' <summary>
    ''' Pumps messages so a hotkey message can reach its window on this thread, until the condition
    ''' holds or a minute passes; the last assert turns a timeout into a failure.
    ''' </summary>
    Private Shared Sub PumpUntil(ByVal done As Func(Of Boolean))
        Dim limit As Date = Date.Now.AddMinutes(1)
        Do Until done() OrElse Date.Now > limit
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Assert.True(done())
    End Sub

    ' Raises a form's own event, as the window system would.
    Private Shared Sub Raise(ByVal f As Form, ByVal onEvent As String, ByVal e As EventArgs)
        ' The On* handlers are protected, so they are looked up by name among non-public instance
        ' methods.
        f.GetType().GetMethod(onEvent, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, {e})
    End Sub

    ' Moves the pointer and raises the overlay's own mouse event there.
    Private Shared Sub Mouse(ByVal f As Form, ByVal onEvent As String, ByVal x As Integer, ByVal y As Integer)
        Cursor.Position = New Point(x, y)
        Raise(f, onEvent, New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    Private Shared Sub Drag(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Dim overlay As inVisibleCapWin = MyProject.Forms.inVisibleCapWin
        Assert.True(overlay.Visible)
        Mouse(overlay, "OnMouseDown", x1, y1)
        Mouse(overlay, "OnMouseMove", x2, y2)
        Mouse(overlay, "OnMouseUp", x2, y2)
    End Sub

    ''' <summary>
    ''' Pixel (0, 0) of a shot of (180, 550, 120, 70) must equal Pattern(180, 550), and so on for
    ''' every pixel, so a lossy format would fail.
    ''' </summary>
    Private Shared Sub AssertShows(ByVal file As String, ByVal area As Rectangle)
        Using img As New Bitmap(file)
            Assert.Equal(area.Size, img.Size)
            For x As Integer = 0 To area.Width - 1
                For y As Integer = 0 To area.Height - 1
                    Assert.Equal(Pattern(area.X + x, area.Y + y).ToArgb(), img.GetPixel(x, y).ToArgb())
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Start_WritesDefaultsThenReadsConfigBack()
        ' With no config, loading writes the defaults: the desktop folder, IMG_, jpg and key 71,
        ' the G the hotkey test presses.
        File.Delete(Config)
        MyProject.Forms.Form1.Show()
        Assert.Equal({"set1=" & Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "set2=IMG_", "set3=jpg", "set4=71"}, File.ReadAllLines(Config))
        Assert.Equal(71, hotVkey_reg)

        ' Edited by hand: spaces around "=", and an empty value keeps the setting before it.
        File.WriteAllLines(Config, {"set1 = " & Shots, "set2=", "set3=png", "set4=84"})
        ' The default Form1 is already showing, so only a new one raises Load again; blank set2
        ' leaves Prefix_fn at IMG_ and set1 gains a separator.
        Call New Form1().Show()
        Assert.Equal({Shots & Sep, "IMG_", "png", "84"}, {Dir_Path, Prefix_fn, Subfix_fn, CStr(hotVkey)})
    End Sub

    <Fact>
    Public Sub Options_ShowSettings_RejectBadInput_SaveGoodInput()
        WriteConfig("S_", "gif", 79)
        Dim saved As String() = File.ReadAllLines(Config)
        Dim o As optionsetup = MyProject.Forms.optionsetup
        o.Show()
        Assert.Equal({Shots & Sep, "S_", "O", "GIF Image (*.gif)"}, {o.Dir_path_txt.Text, o.Prefix_fn_txt.Text, o.hotVkey_lst.Text, o.Subfix_fn_lst.Text})

        ' 确实 with a bad value shows the message and keeps the dialog open, with nothing saved.
        Dim messages As Integer = 0
        ' Each PerformClick blocks while its message box is modal, so this timer, ticking inside
        ' that modal loop, closes the boxes and counts them.
        Dim closer As New Timer With {.Interval = 50}
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(m) m.GetType().Name = "MessageBoxForm").ToList()
                                        messages += 1
                                        f.Close()
                                    Next
                                End Sub
        closer.Start()
        ' An empty folder, a blank prefix and a prefix with an asterisk, each of which must raise
        ' one message.
        For Each bad As String() In {New String() {"", "P_"}, New String() {Shots, " "}, New String() {Shots, "a*b"}}
            o.Dir_path_txt.Text = bad(0)
            o.Prefix_fn_txt.Text = bad(1)
            o.Button1.PerformClick()
            Assert.True(o.Visible)
        Next
        closer.Stop()
        Assert.Equal(3, messages)
        Assert.Equal(saved, File.ReadAllLines(Config))

        ' 取消 closes without saving.
        o.Button2.PerformClick()
        Assert.False(o.Visible)
        Assert.Equal(saved, File.ReadAllLines(Config))

        o = MyProject.Forms.optionsetup
        o.Show()
        o.Prefix_fn_txt.Text = "P_"
        o.hotVkey_lst.Text = "T"
        o.Subfix_fn_lst.Text = "PNG Image (*.png)"
        ' Coming back to the dialog from another window keeps what was typed.
        Raise(o, "OnActivated", EventArgs.Empty)
        o.Button1.PerformClick()
        Assert.False(o.Visible)
        ' T is saved as 84, png comes from its list text and the folder keeps the separator the
        ' dialog added.
        Assert.Equal({"set1=" & Shots & Sep, "set2=P_", "set3=png", "set4=84"}, File.ReadAllLines(Config))
        Assert.Equal(84, hotVkey_reg)
    End Sub

    <Fact>
    Public Sub OptionMaps_KeepTheSettingForUnknownText()
        ' Each map leaves its output at the current value when the input is not in its table:
        ' empty text, key 65, RAW and raw all miss.
        Dim o As New optionsetup
        Dim vkey As Integer = 79
        o.map_Visual_to_vkey(vkey, "")
        Dim text As String = "G"
        o.map_vkey_to_Visual(65, text)
        Subfix_fn = "bmp"
        o.Subfix_fn_lst.Text = "TIFF Image (*.tif)"
        Assert.Equal({"79", "G", "bmp", "TIFF Image (*.tif)"}, {CStr(vkey), text, o.map_Visual_to_Format("RAW"), o.map_Format_to_Visual("raw")})
    End Sub

    <Fact>
    Public Sub AreaCapture_FromTheButton_SavesTheDraggedRectangle()
        ' Dragging from bottom right to top left still saves the normalised rectangle, and
        ' numbering starts at 001 in the new folder.
        WriteConfig("IMG_", "png", 71)
        Dim main As Form1 = MyProject.Forms.Form1
        main.Show()
        main.Button1.PerformClick()
        Assert.False(main.Visible)
        Drag(300, 620, 180, 550)
        Assert.True(main.Visible)
        AssertShows(Path.Combine(Shots, "IMG_001.png"), New Rectangle(180, 550, 120, 70))

        main.Button1.PerformClick()
        Drag(700, 600, 740, 630)
        AssertShows(Path.Combine(Shots, "IMG_002.png"), New Rectangle(700, 600, 40, 30))

        ' A click without a drag still saves a file, and the program goes on.
        main.Button1.PerformClick()
        ' Equal corners give makeRectangle a zero-size rectangle, yet the saved file is 1 by 1.
        Drag(600, 600, 600, 600)
        Assert.Equal(New Size(1, 1), New Bitmap(Path.Combine(Shots, "IMG_003.png")).Size)
        Assert.True(main.Visible)
    End Sub

    <Fact>
    Public Sub Hotkey_StartsAnAreaCapture_AndFollowsTheOptions()
        WriteConfig("HK_", "png", 71)
        MyProject.Forms.Form1.Show()
        ' xdotool sends the key through the X server and the message arrives later, hence the
        ' pumping until the overlay opens.
        Run("xdotool", "key ctrl+g")
        PumpUntil(Function() MyProject.Forms.inVisibleCapWin.Visible)
        Drag(500, 500, 560, 540)
        AssertShows(Path.Combine(Shots, "HK_001.png"), New Rectangle(500, 500, 60, 40))

        Dim o As optionsetup = MyProject.Forms.optionsetup
        o.Show()
        ' Saving T in the dialog moves the hotkey, so ctrl+t starts the next capture.
        o.hotVkey_lst.Text = "T"
        o.Button1.PerformClick()
        Run("xdotool", "key ctrl+t")
        PumpUntil(Function() MyProject.Forms.inVisibleCapWin.Visible)
        Drag(520, 510, 500, 500)
        AssertShows(Path.Combine(Shots, "HK_002.png"), New Rectangle(500, 500, 20, 10))
    End Sub

    <Fact>
    Public Sub ScreenCapture_TakesTheDesktopAndTheForegroundWindow()
        Dim sc As New ScreenCapture
        Dim size As Size = Screen.PrimaryScreen.Bounds.Size
        ' Argument 2 takes the whole primary screen; below, 1 yields the red form just shown, with
        ' the pointer over it.
        Using whole As Bitmap = sc.CaptureScreen(2)
            Assert.Equal(size, whole.Size)
            Assert.Equal(Pattern(size.Width - 1, size.Height - 1).ToArgb(), whole.GetPixel(size.Width - 1, size.Height - 1).ToArgb())
        End Using

        Dim f As New Form With {.FormBorderStyle = FormBorderStyle.None, .BackColor = Color.Red, .StartPosition = FormStartPosition.Manual, .Location = New Point(600, 100)}
        f.Show()
        f.Refresh()
        Application.DoEvents()
        Cursor.Position = New Point(f.Left + 50, f.Top + 50)
        Using win As Bitmap = sc.CaptureScreen(1)
            Assert.Equal(f.Size, win.Size)
            Assert.Equal(Color.Red.ToArgb(), win.GetPixel(win.Width \ 2, win.Height \ 2).ToArgb())
        End Using
        Directory.CreateDirectory(Shots)
        Dim file As String = Path.Combine(Shots, "window.bmp")
        sc.CaptureWindowToFile(f.Handle, file, Imaging.ImageFormat.Bmp)
        Using saved As New Bitmap(file)
            Assert.Equal(f.ClientSize, saved.Size)
            Assert.Equal(Color.Red.ToArgb(), saved.GetPixel(saved.Width \ 2, saved.Height \ 2).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub Cap_screen_SavesInTheFormatTheExtensionNames()
        Directory.CreateDirectory(Shots)
        ' Area and imgRect are set before Cap_screen, which takes neither; a 4 by 4 rectangle
        ' keeps files small.
        Area = 3
        imgRect = New Rectangle(0, 0, 4, 4)
        Dim formats As New Dictionary(Of String, Imaging.ImageFormat) From {{"jpg", Imaging.ImageFormat.Jpeg}, {"bmp", Imaging.ImageFormat.Bmp}, {"gif", Imaging.ImageFormat.Gif}, {"png", Imaging.ImageFormat.Png}, {"tif", Imaging.ImageFormat.Tiff}}
        For Each ext As String In formats.Keys
            Dim file As String = Path.Combine(Shots, "a." & ext)
            Call New Form1().Cap_screen(file, ext)
            Using img As Image = Image.FromFile(file)
                ' The decoded format Guid, not the file name, shows which encoder wrote the file.
                Assert.Equal(formats(ext).Guid, img.RawFormat.Guid)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub Break_line_SplitsAtTheFirstEqualsAndSkipsEmptyParts()
        Dim key As String = "", value As String = ""
        ' The split is at the first "=" with both sides trimmed, so "set1 = /a=b" gives set1 and
        ' /a=b; no "=" or an empty side returns False.
        Assert.True(Break_line("set1 = /a=b", key, value))
        Assert.Equal({"set1", "/a=b"}, {key, value})
        Assert.False(Break_line("set1", key, value))
        Assert.False(Break_line("set2 =", key, value))
        Assert.False(Break_line("= x", key, value))
    End Sub

    <Fact>
    Public Sub Standardize_path_EndsWithOneSeparator()
        Assert.Equal("/tmp/a" & Sep, Standardize_path("/tmp/a"))
        Assert.Equal("/tmp/a" & Sep, Standardize_path("/tmp/a" & Sep))
    End Sub

    <Fact>
    Public Sub makeup_Filename_RestartsInANewFolder_AndCountsPastExistingFiles()
        Dim num As Integer = 5
        ' With no matching files the count restarts at 001 whatever num held; with 001 and 002
        ' present, counting from 0 gives 003 and writes 3 back into num.
        Assert.Equal(Shots & Sep & "P_001.png", makeup_Filename(num, Shots, "P_", "png"))
        File.WriteAllText(Path.Combine(Shots, "P_001.png"), "")
        File.WriteAllText(Path.Combine(Shots, "P_002.png"), "")
        num = 0
        Assert.Equal(Shots & Sep & "P_003.png", makeup_Filename(num, Shots, "P_", "png"))
        Assert.Equal(3, num)
    End Sub

End Class
