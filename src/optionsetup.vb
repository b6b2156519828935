''' <summary>
''' Options dialog that shows, checks and stores the capture settings kept in shared variables:
''' output folder, file-name prefix, image format and hotkey. On load it applies defaults, reads
''' config.set from the startup folder, fills the controls and registers the hotkey; each time the
''' form becomes visible it refills the controls from the stored values. Saving moves values from
''' the controls to the variables and then to the file. The hotkey is registered again only when the
''' key or the modifier differs from the _reg values. List entries map to settings by position
''' through the Vkeys and Formats tables.
''' </summary>
Public Class optionsetup

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim strval As String

        ' Only whether a field name comes back matters here; the name itself is never shown, and
        ' nothing is read or saved when the check fails.
        strval = Check_empty_fields()
        If strval <> "" Then
            MsgBox("输入或者选择的数据不正确!")
            Exit Sub
        End If

        Read_parameters_from_screen()

        Save_config()

        ' The old registration is unloaded before Hotkey_Load, so the previous combination is
        ' dropped before the new one is registered.
        If ((hotVkey_reg <> hotVkey) Or (hotfsModifiers_reg <> hotfsModifiers)) Then
            inVisibleHotkey.hotkey_unload()
            inVisibleHotkey.Hotkey_Load()
        End If

        Me.Close()

    End Sub

    ''' <summary>
    ''' Checks the folder before the prefix and returns the name of the first control that fails, or
    ''' an empty string when both pass; the prefix must be non-blank and accepted by isFilename.
    ''' </summary>
    Public Function Check_empty_fields() As String
        If Trim(Dir_path_txt.Text) = "" Then
            Return "Dir_path_txt"
        End If
        If ((Trim(Prefix_fn_txt.Text) = "") Or (Not isFilename(Prefix_fn_txt.Text))) Then
            Return "Prefix_fn_txt"
        End If
        Return ""

    End Function

    Public Sub Read_parameters_from_screen()
        Dir_Path = Trim(Dir_path_txt.Text)
        Prefix_fn = Trim(Prefix_fn_txt.Text)

        hotfsModifiers = 2 ' now only CTRL key combination :
        ' hotVkey is passed ByRef, and it keeps its current value when the list text matches no
        ' item.
        map_Visual_to_vkey(hotVkey, hotVkey_lst.Text)
        Subfix_fn = map_Visual_to_Format(Subfix_fn_lst.Text)
    End Sub

    Public Sub Save_config()
        ' Depends on Startup_path having been set by Load_config when the form loaded.
        set_Config(Startup_path + "config.set")

    End Sub

    Private Sub Dir_path_btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dir_path_btn.Click
        Dim Setting_path As String

        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            Setting_path = Standardize_path(FolderBrowserDialog1.SelectedPath)
            Dir_path_txt.Text = Setting_path

        End If

    End Sub

    ''' <summary>
    ''' Closes without reading the controls, so any edits are dropped and the next showing restores
    ''' the stored values.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Each time the dialog opens it shows the stored values; edits stay while it is open.
    ''' </summary>
    Private Sub optionsetup_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged

        If Me.Visible Then Show_parameters_on_screen()

    End Sub

    Public Sub Show_parameters_on_screen()
        Dir_path_txt.Text = Dir_Path
        Prefix_fn_txt.Text = Prefix_fn
        ' hotVkey_lst.Text is a property passed ByRef, so Visual Basic writes the matched item
        ' back to the list's Text after the call returns.
        map_vkey_to_Visual(hotVkey, hotVkey_lst.Text)
        Subfix_fn_lst.Text = map_Format_to_Visual(Subfix_fn)
    End Sub

    Private Sub optionsetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        load_default_if_needed()

        Load_config()

        Show_parameters_on_screen()

        Call inVisibleHotkey.Hotkey_Load()

    End Sub

    Public Sub Load_config()
        ' Startup_path must be set first, because the next line uses it to build the config path.
        Call get_Startup_path()

        get_Config(Startup_path + "config.set")
    End Sub

    ' The lists and the settings go by position: hotVkey_lst {"T", "G", "O"} and Subfix_fn_lst's
    ' five entries. Empty or unknown text keeps the current setting.
    Private ReadOnly Vkeys() As Integer = {84, 71, 79}
    Private ReadOnly Formats() As String = {"jpg", "bmp", "gif", "png", "tif"}

    Public Sub map_Visual_to_vkey(ByRef vkey As Integer, ByVal text As String)
        Dim i As Integer = hotVkey_lst.Items.IndexOf(text)
        ' For example, text "G" is item 1, so vkey becomes Vkeys(1), which is 71.
        If i >= 0 Then vkey = Vkeys(i)
    End Sub

    Public Sub map_vkey_to_Visual(ByVal vkey As Integer, ByRef text As String)
        Dim i As Integer = Array.IndexOf(Vkeys, vkey)
        If i >= 0 Then text = hotVkey_lst.Items(i)
    End Sub

    Public Function map_Visual_to_Format(ByVal text As String) As String
        Dim i As Integer = Subfix_fn_lst.Items.IndexOf(text)
        If i < 0 Then Return Subfix_fn
        Return Formats(i)
    End Function

    Public Function map_Format_to_Visual(ByVal ext As String) As String
        Dim i As Integer = Array.IndexOf(Formats, ext)
        ' Falling back to the list's current Text means the assignment in
        ' Show_parameters_on_screen leaves the list unchanged when the extension is unknown.
        If i < 0 Then Return Subfix_fn_lst.Text
        Return Subfix_fn_lst.Items(i)
    End Function

End Class
