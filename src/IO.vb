' Manages the capture tool's settings file and builds output file names. get_Startup_path has to
' run first so that Startup_path ends with a separator. load_default_if_needed then writes
' config.set with default values if the file is missing. get_Config reads it back line by line
' through Break_line into the shared globals, and set_Config writes them out again.
' makeup_Filename turns those globals and a caller-held counter into the next unused numbered
' path, and isFilename screens typed names for reserved path characters.
Imports System.IO

Module IO
    Public Sub load_default_if_needed()

        Dim file_exists As Boolean
        ' Startup_path and the file name are joined directly, so this relies on Standardize_path
        ' having added the trailing separator.
        file_exists = File.Exists(Startup_path & "config.set")

        If file_exists = False Then

            Dir_Path = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
            Prefix_fn = "IMG_"
            Subfix_fn = "jpg"
            hotfsModifiers = 2
            hotVkey = 71
            Area = 3

            ' The defaults are written out straight away, so a later get_Config finds a complete
            ' file.
            Call set_Config(Startup_path & "config.set")

        End If

    End Sub


    Public Sub get_Startup_path()
        '=== Get Current Execute File Path===
        Dim TempPath As String = Application.StartupPath
        TempPath = Standardize_path(TempPath)
        GlobalVar.Startup_path = TempPath
    End Sub

    Public Sub get_Config(ByVal Config_fn As String)
        Dim Rstream As StreamReader = New StreamReader(Config_fn)
        Dim rLine As String
        Dim pVars As String = ""
        Dim pValues As String = ""

        ' Lines with no "=" or with an empty key or value are skipped, as are unknown keys, so
        ' those settings keep their current values.
        Do While Not (Rstream.Peek() = -1)
            rLine = Trim(Rstream.ReadLine)
            If Break_line(rLine, pVars, pValues) Then
                Select Case pVars
                    Case "set1"
                        Dir_Path = pValues
                        Dir_Path = Standardize_path(Dir_Path)
                    Case "set2"
                        Prefix_fn = pValues
                    Case "set3"
                        Subfix_fn = pValues
                    Case "set4"
                        ' Val reads only a leading number, so a non-numeric value gives 0.
                        hotVkey = Val(pValues)
                    Case Else
                End Select
            End If
        Loop
        ' These two values are never read from the file, so they are reset here on every load.
        hotfsModifiers = 2
        Area = 3

        Rstream.Close()
    End Sub

    Public Sub set_Config(ByVal Config_fn As String)

        Dim Wstream As StreamWriter = New StreamWriter(Config_fn)
        Wstream.WriteLine("set1=" & GlobalVar.Dir_Path)
        Wstream.WriteLine("set2=" & Prefix_fn)
        Wstream.WriteLine("set3=" & Subfix_fn)
        ' Only these four keys are saved, matching the set1 to set4 cases that get_Config reads.
        Wstream.WriteLine("set4=" & hotVkey)
        Wstream.Close()
        Wstream.Dispose()
    End Sub

    Public Function Break_line(ByVal Line As String, ByRef Vars As String, ByRef Values As String) As Boolean

        Dim tmpint As Integer
        ' The line is split at the first "=", so "set1=C:\a=b" gives the key "set1" and the value
        ' "C:\a=b".
        tmpint = InStr(Line, "=")
        If tmpint = 0 Then
            Break_line = False
            Exit Function
        End If
        Vars = Trim(Microsoft.VisualBasic.Left(Line, tmpint - 1))
        Values = Trim(Microsoft.VisualBasic.Right(Line, Microsoft.VisualBasic.Len(Line) - tmpint))

        ' A line such as "set2=" returns False, so get_Config leaves the prefix unchanged.
        If ((Line = "") Or (Vars = "") Or (Values = "")) Then
            Break_line = False
        Else
            Break_line = True
        End If

    End Function

    Public Function Standardize_path(ByVal aPath As String) As String

        ' Ends the path with the running system's separator. Example: "/tmp/shots" becomes
        ' "/tmp/shots/" ("C:\shots" becomes "C:\shots\" on Windows); an empty path becomes the
        ' separator alone.
        If Microsoft.VisualBasic.Right(aPath, 1) <> Path.DirectorySeparatorChar Then
            aPath = aPath & Path.DirectorySeparatorChar
        End If

        Standardize_path = aPath

    End Function

    ''' <summary>
    ''' Scr_num is passed ByRef so numbering carries on from the last call; with Scr_num 4, prefix
    ''' IMG_ and extension jpg, this tries IMG_005.jpg first, then IMG_006.jpg if that file already
    ''' exists.
    ''' </summary>
    Public Function makeup_Filename(ByRef Scr_num As Integer, ByVal Dir_Path As String, ByVal Prefix_fn As String, ByVal Subfix_fn As String) As String

        Dim File_name As String

        Dir_Path = Standardize_path(Dir_Path)
        If Not Directory.Exists(Dir_Path) Then
            Directory.CreateDirectory(Dir_Path)
            ' In a newly created folder the count restarts, so the first file is numbered 001.
            Scr_num = 0
        End If

        Do
            If Scr_num < 0 Then System.Diagnostics.Debugger.Break()
            Scr_num = Scr_num + 1
            File_name = Dir_Path & Prefix_fn
            ' The "000" format pads to three digits, and numbers of 1000 or more print in full.
            File_name = File_name & Format(Scr_num, "000")
            File_name = File_name & "." & Subfix_fn
        Loop Until (Not File.Exists(File_name))

        makeup_Filename = File_name

    End Function

    Public Function isFilename(ByVal Filename As String) As Boolean

        Dim i As Integer
        Dim pChar As Char

        Filename = Trim(Filename)
        ' An empty or all-blank name never enters the loop, so the function returns False.
        For i = 0 To Len(Filename) - 1
            pChar = Filename(i)
            Select Case pChar
                Case "\"c, "/"c, ":"c, "*"c, "?"c, """"c, "<"c, ">"c, "|"c
                    isFilename = False
                    Exit Function
                Case Else
                    isFilename = True
            End Select
        Next i

    End Function

End Module
