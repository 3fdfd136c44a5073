Imports System.Diagnostics
Imports System.Text
Imports System.Text.RegularExpressions
Imports Npgsql

''' <summary>Runs the built program in its own process under Xvfb, presses its keys and reads its windows, settings, log and database.</summary>
Public Module Prog
    ''' <summary>
    ''' The program runs with this directory as its working directory, so it finds its files in the
    ''' same INI and LOG folders.
    ''' </summary>
    Public ReadOnly Dir As String = TestContext.CurrentContext.TestDirectory
    Public ReadOnly SettingsFile As String = Path.Combine(Dir, "INI", "初期設定.xml")
    Public ReadOnly DefinitionFile As String = Path.Combine(Dir, "INI", "H0544MT_価格変更実行.xml")
    Public ReadOnly LogFile As String = Path.Combine(Dir, "LOG", "H0544MT.log")
    ''' <summary>
    ''' The settings, definition and log files are all read and written in this encoding.
    ''' </summary>
    Public ReadOnly SJIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    Public Const Title As String = "消費税価格変更実行処理"
    ''' <summary>
    ''' Only the most recently started process is tracked; Start overwrites this, and Ended and
    ''' TearDown act on it.
    ''' </summary>
    Public Proc As Process

    ''' <summary>The shipped settings, pointed at the test database, with the given settings changed.</summary>
    Public Sub WriteSettings(ParamArray nameValues() As String)
        ' The template is the shipped settings file under src, three levels above the test
        ' directory. The only default change is the database name.
        Dim text As String = File.ReadAllText(Path.Combine(Dir, "..", "..", "..", "src", "INI", "初期設定.xml"), SJIS)
        text = text.Replace("Database=h0544mt;", "Database=h0544mt_test;")
        ' The arguments are read as name and value pairs, so an odd count throws. The pattern's
        ' "." does not cross line breaks, so only elements written on one line are replaced.
        For i As Integer = 0 To nameValues.Length - 1 Step 2
            text = Regex.Replace(text, "<" & nameValues(i) & ">.*?</" & nameValues(i) & ">", "<" & nameValues(i) & ">" & nameValues(i + 1) & "</" & nameValues(i) & ">")
        Next
        File.WriteAllText(SettingsFile, text, SJIS)
    End Sub

    Public Function Setting(name As String) As String
        ' The first element with that name is read. An absent element gives "", because a failed
        ' match's group value is empty.
        Return Regex.Match(File.ReadAllText(SettingsFile, SJIS), "<" & name & ">(.*?)</").Groups(1).Value
    End Function

    Public Function Log() As String
        ' SetUp deletes the log, so before the program writes one this returns "".
        Return If(File.Exists(LogFile), File.ReadAllText(LogFile, SJIS), "")
    End Function

    Public Sub Start(Optional args As String = "", Optional exe As String = "H0544MT.exe")
        Dim psi As New ProcessStartInfo("mono", exe & " " & args) With {.WorkingDirectory = Dir, .UseShellExecute = False}
        ' MONO_IOMAP=all lets mono resolve paths regardless of letter case and backslashes.
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Proc = Process.Start(psi)
    End Sub

    Public Function Ended(Optional seconds As Integer = 20) As Boolean
        ' On timeout this returns False and leaves the process running for TearDown.
        Return Proc.WaitForExit(seconds * 1000)
    End Function

    Private Function Run(cmd As String, args As String) As String
        Dim psi As New ProcessStartInfo(cmd, args) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        psi.StandardOutputEncoding = Encoding.UTF8
        Using p As Process = Process.Start(psi)
            ' The output is read to its end before waiting. Waiting first could block if the child
            ' filled the pipe.
            Dim out As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return out
        End Using
    End Function

    ''' <summary>Every window's name: each control of the program is a window named by its text.</summary>
    Public Function Tree() As String
        Return Run("xwininfo", "-root -tree")
    End Function

    ''' <summary>
    ''' The check runs once at once and then every 200 ms. Assert.Fail throws, and that is what ends
    ''' the loop on timeout.
    ''' </summary>
    Private Function Poll(Of T)(find As Func(Of T), found As Func(Of T, Boolean), what As String, seconds As Integer) As T
        Dim until As Date = Now.AddSeconds(seconds)
        Do
            Dim value As T = find()
            If found(value) Then Return value
            If Now > until Then Assert.Fail("timed out waiting for " & what)
            Threading.Thread.Sleep(200)
        Loop
    End Function

    ''' <summary>Waits for a top-level window of that name (a child of the window manager's frame) and returns its id.</summary>
    Public Function WaitTop(name As String) As String
        ' Exactly eight spaces of indent in the xwininfo tree marks a child of a frame. Deeper
        ' controls are indented further, so they never match.
        Return Poll(Function() Regex.Match(Tree(), "^ {8}(0x[0-9a-f]+) """ & Regex.Escape(name) & """:", RegexOptions.Multiline).Groups(1).Value,
                    Function(id) id <> "", name, 20)
    End Function

    Public Sub WaitText(text As String, Optional present As Boolean = True)
        ' Only a whole quoted window name matches, not part of one. Passing present False waits
        ' for that name to disappear.
        Poll(Function() Tree().Contains("""" & text & """"), Function(b) b = present, text, 20)
    End Sub

    Public Sub Press(win As String, ParamArray keys() As String)
        For Each k As String In keys
            ' The window is activated again before every key. The pause gives the program time to
            ' handle the key before the next one.
            Run("xdotool", "windowactivate " & win)
            Run("xdotool", "key " & k)
            Threading.Thread.Sleep(300)
        Next
    End Sub

    ''' <summary>Clicks the window of that name, such as a key of the key bar.</summary>
    Public Sub Click(name As String)
        ' This takes the first window of that name at any depth, without waiting. If none exists,
        ' the id is empty.
        Run("xdotool", "mousemove --window " & Regex.Match(Tree(), "(0x[0-9a-f]+) """ & Regex.Escape(name) & """:").Groups(1).Value & " 10 10 click 1")
    End Sub

    ''' <summary>Replaces the text of the box that has the focus, then presses Enter.</summary>
    Public Sub Enter(win As String, text As String)
        ' At most ten characters are cleared. The BackSpaces and the typed text go to whatever
        ' window has the focus.
        Press(win, "End")
        For i As Integer = 1 To 10
            Run("xdotool", "key BackSpace")
        Next
        Run("xdotool", "type " & text)
        Press(win, "Return")
    End Sub

    ''' <summary>Answers the next message box of that title.</summary>
    Public Sub Answer(Optional title As String = "H0544MT")
        Press(WaitTop(title), "Return")
    End Sub

    Public Function Db() As NpgsqlConnection
        Dim cnn As New NpgsqlConnection("Host=localhost;Database=h0544mt_test;Username=h0544mt;Password=h0544mt")
        cnn.Open()
        Return cnn
    End Function

    ''' <summary>
    ''' All statements share one connection and run in order with no enclosing transaction.
    ''' Statements before a failing one stay applied.
    ''' </summary>
    Public Sub Sql(ParamArray statements() As String)
        Using cnn = Db()
            For Each s As String In statements
                Using cmd As New NpgsqlCommand(s, cnn)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    Public Function Rows(query As String) As List(Of String)
        Dim list As New List(Of String)
        Using cnn = Db(), cmd As New NpgsqlCommand(query, cnn), rdr = cmd.ExecuteReader()
            While rdr.Read()
                ' Each row becomes its values joined by commas through ToString. Numeric columns
                ' give text like "100.00", and a NULL gives an empty field.
                list.Add(String.Join(",", Enumerable.Range(0, rdr.FieldCount).Select(Function(i) rdr(i).ToString())))
            End While
        End Using
        Return list
    End Function
End Module
