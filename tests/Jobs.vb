''' <summary>The program's jobs, each through the built program in its own process.</summary>
<TestFixture>
Public Class Jobs
    ''' <summary>
    ''' Both dates are fixed when the fixture instance is built, in the yyyyMMdd form that Reserve
    ''' writes into KHENKO and that the LSIIRE query in the F12 test compares against.
    ''' </summary>
    Private ReadOnly Today As String = Format(Now, "yyyyMMdd")
    Private ReadOnly Tomorrow As String = Format(Now.AddDays(1), "yyyyMMdd")

    ''' <summary>
    ''' Every test starts from the same state: four seeded products priced at 100, freshly written
    ''' settings, and no screen definition file or log, so the program writes a new definition and
    ''' each log check sees only that test's run.
    ''' </summary>
    <SetUp>
    Public Sub SetUp()
        ' The rename must come first. The database-error test leaves LSIIRE renamed to LSIIRE_OFF
        ' if it fails midway, and TRUNCATE names LSIIRE, so it would fail while that table is
        ' missing.
        Sql("ALTER TABLE IF EXISTS LSIIRE_OFF RENAME TO LSIIRE",
            "TRUNCATE SYSTM, SNAME, SYOHN, SSYOHN, LSIIRE, KHENKO",
            "INSERT INTO SYSTM VALUES (1, 1, 4, 20)",
            "INSERT INTO SNAME VALUES (1, 999, 40, 1, 0), (1, 999, 144, 544, 0), (1, 999, 188, 1, 2), (1, 999, 189, 3, 4), (1, 999, 214, 0, 1)",
            "INSERT INTO SYOHN VALUES (1, 1, 11, 10, 100, 1, 100, 110, 200, 220, 20260101, 20260101, 0, 9, 'OLD')," &
            " (1, 1, 12, 50, 100, 1, 100, 110, 200, 220, 20260101, 20260101, 0, 9, 'OLD')," &
            " (1, 2, 21, 10, 100, 1, 100, 110, 200, 220, 20260101, 20260101, 0, 9, 'OLD')," &
            " (1, 3, 31, 10, 100, 1, 100, 110, 200, 220, 20260101, 20260101, 0, 9, 'OLD')")
        WriteSettings()
        File.Delete(DefinitionFile)
        File.Delete(LogFile)
    End Sub

    ''' <summary>
    ''' A test that fails or times out can leave the program running. Killing it keeps its window,
    ''' which has the same title, from being found by the next test's WaitTop.
    ''' </summary>
    <TearDown>
    Public Sub TearDown()
        If Proc IsNot Nothing AndAlso Not Proc.HasExited Then Proc.Kill()
    End Sub

    ''' <summary>
    ''' Adds a KHENKO row for store, product and due day, and derives its prices from dkin. For
    ''' example, dkin 150 stores 150, 160, 300 and 320, and 320 is the UKINS the F12 test expects in
    ''' SSYOHN.
    ''' </summary>
    Private Sub Reserve(tenpo As Integer, jan As Integer, day As String, dkin As Integer)
        Sql(String.Format("INSERT INTO KHENKO VALUES (1, {0}, {1}, {2}, 200, 2, {3}, {3} + 10, {3} * 2, {3} * 2 + 20)", tenpo, jan, day, dkin))
    End Sub

    ''' <summary>
    ''' DKIN comes back with two decimals, such as "100.00", and the rows are ordered by store and
    ''' product so the list compares directly with Unchanged.
    ''' </summary>
    Private Function Prices() As List(Of String)
        Return Rows("SELECT TENPO, SYOHN, DKIN FROM SYOHN ORDER BY TENPO, SYOHN")
    End Function

    ''' <summary>
    ''' The seeded prices, in the order Prices returns them.
    ''' </summary>
    Private ReadOnly Unchanged As String() = {"1,11,100.00", "1,12,100.00", "2,21,100.00", "3,31,100.00"}

    <Test>
    Public Sub StartUp_ShowsTheRangeScreen_AndF1Ends()
        Start()
        Dim win As String = WaitTop(Title)
        For Each s As String In {Title, "H0544MT", "店舗番号:", "担当者:", "00001", "F1" & vbLf & "終了", "F3" & vbLf & "中止",
                                 "F12" & vbLf & "実行", "F1 " & vbLf & "担当者", "F5 " & vbLf & "設定", "F8" & vbLf & "ＣＳＶ",
                                 "基準日付*:", "店舗*:", "部門*:"}
            WaitText(s)
        Next
        Press(win, "F1")
        Assert.That(Ended(), [Is].True)
        Assert.That(Proc.ExitCode, [Is].EqualTo(0))
    End Sub

    ''' <summary>
    ''' Each case breaks one startup input: the settings file is deleted, the connection string is
    ''' pointed at port 1, or the definition file is replaced by a lone unclosed root tag. The
    ''' program must then show one message box and exit.
    ''' </summary>
    <TestCase("no settings file")>
    <TestCase("database unreachable")>
    <TestCase("screen definition unreadable")>
    Public Sub StartUp_Failing_ShowsAMessageAndEnds(failure As String)
        Select Case failure
            Case "no settings file" : File.Delete(SettingsFile)
            Case "database unreachable" : WriteSettings("Xmlオラクル", "Host=localhost;Port=1;Database=h0544mt_test;Username=h0544mt;Password=h0544mt")
            Case Else : File.WriteAllText(DefinitionFile, "<XmlData>", SJIS)
        End Select
        Start()
        Answer()
        Assert.That(Ended(), [Is].True, "the program ends after the message, with no range screen waiting")
    End Sub

    ''' <summary>
    ''' The entered 7 must appear zero-padded as 00007, and after F1 the Xml担当者 element of the
    ''' settings file must hold that same value.
    ''' </summary>
    <Test>
    Public Sub ShiftF1_ChangesTheOperator_AndTheExitWritesItBack()
        Start()
        Dim win As String = WaitTop(Title)
        Press(win, "shift+F1")
        Enter(WaitTop("担当者"), "7")
        WaitText("00007")
        Press(win, "F1")
        Assert.That(Ended(), [Is].True)
        Assert.That(Setting("Xml担当者"), [Is].EqualTo("00007"))
    End Sub

    ''' <summary>
    ''' The first run writes the definition file, because SetUp deleted it. The second run must open
    ''' under the title edited into that file, which shows the file is read back on start.
    ''' </summary>
    <Test>
    Public Sub ScreenDefinition_IsWrittenWhenMissing_AndUsedAsEdited()
        Start()
        Press(WaitTop(Title), "F1")
        Assert.That(Ended(), [Is].True)
        Assert.That(File.ReadAllText(DefinitionFile, SJIS), Does.Contain(Title))
        File.WriteAllText(DefinitionFile, File.ReadAllText(DefinitionFile, SJIS).Replace(Title, "テスト実行処理"), SJIS)
        Start()
        Press(WaitTop("テスト実行処理"), "F1")
        Assert.That(Ended(), [Is].True)
    End Sub

    ''' <summary>
    ''' The key is clicked with the mouse rather than pressed. The prompt must leave the window
    ''' tree, and the prices must stay unchanged.
    ''' </summary>
    <Test>
    Public Sub F3_ClickedOnTheKeyBar_ClearsTheKeyBarMessage()
        Start()
        WaitTop(Title)
        WaitText("適用対象日付を設定してください。")
        Click("F3" & vbLf & "中止")
        WaitText("適用対象日付を設定してください。", False)
        Assert.That(Prices(), [Is].EqualTo(Unchanged))
    End Sub

    ''' <summary>
    ''' Password 999 must produce only a message box and no settings window; only 1234 opens the
    ''' settings screen, which F1 then closes.
    ''' </summary>
    <Test>
    Public Sub ShiftF5_OpensTheSettingsScreenOnlyWithTheSuperPassword()
        Start()
        Dim win As String = WaitTop(Title)
        Press(win, "shift+F5")
        Enter(WaitTop("パスワード"), "999")
        Answer()
        WaitText("FrmH0544MT_設定", False)
        Press(win, "shift+F5")
        Enter(WaitTop("パスワード"), "1234")
        WaitText("格上格下適用処理 設定")
        Press(WaitTop("FrmH0544MT_設定"), "F1")
        WaitText("FrmH0544MT_設定", False)
        Press(win, "F1")
        Assert.That(Ended(), [Is].True)
    End Sub

    ''' <summary>
    ''' Xml最終仕入Set "1" must give two LSIIRE rows for today, and "0" must give none. The test fills
    ''' the range as stores 1 to 2 and departments 0 to 20. Product 12, the only seeded row with 50
    ''' in its fourth column, stays at 100, and so does store 3. Of the two reservations for store
    ''' 1, product 11, the test expects 150, the first one. Tomorrow's 999 for store 2 must be
    ''' ignored.
    ''' </summary>
    <TestCase("1", 2)>
    <TestCase("0", 0)>
    Public Sub F12_WritesThePricesDueForTheStoresAndDepartments(lastPurchaseSet As String, lastPurchaseRows As Integer)
        WriteSettings("Xml最終仕入Set", lastPurchaseSet)
        Reserve(1, 11, Today, 150)
        Reserve(1, 11, Today, 160)
        Reserve(1, 12, Today, 170)
        Reserve(2, 21, Today, 180)
        Reserve(3, 31, Today, 190)
        Reserve(2, 21, Tomorrow, 999)
        Start()
        Dim win As String = WaitTop(Title)
        Press(win, "Return")
        Enter(win, "1")
        Enter(win, "2")
        Enter(win, "0")
        Enter(win, "20")
        Press(win, "F12")
        Answer()
        WaitText("消費税価格変更処理を終了しました。")
        Assert.That(Prices(), [Is].EqualTo({"1,11,150.00", "1,12,100.00", "2,21,180.00", "3,31,100.00"}))
        Assert.That(Rows("SELECT TENPO, SYOHN, DKIN, UKINS, PGMID FROM SSYOHN ORDER BY TENPO"), [Is].EqualTo({"1,11,150.00,320.00,H0544MT", "2,21,180.00,380.00,H0544MT"}))
        Assert.That(Rows("SELECT TENPO, DATE, DKIN FROM LSIIRE WHERE DATE = " & Today).Count, [Is].EqualTo(lastPurchaseRows))
        Assert.That(Log(), Does.Contain("対象商品数 : 2"))
    End Sub

    ''' <summary>
    ''' The only reservation is for tomorrow, so nothing is due and no SSYOHN row may be written.
    ''' </summary>
    <Test>
    Public Sub F12_WithNothingDue_WritesNothing()
        Reserve(1, 11, Tomorrow, 150)
        Start()
        Dim win As String = WaitTop(Title)
        Press(win, "F12")
        Answer()
        WaitText("消費税価格変更処理はありませんでした。")
        Assert.That(Prices(), [Is].EqualTo(Unchanged))
        Assert.That(Rows("SELECT * FROM SSYOHN"), [Is].Empty)
    End Sub

    ''' <summary>
    ''' Renaming LSIIRE makes the run's write to it fail. Two message boxes follow, titled "Stubs"
    ''' and then "H0544MT". The prices and SSYOHN must both show that the whole run was undone.
    ''' After the table is restored, F12 in the same process must succeed.
    ''' </summary>
    <Test>
    Public Sub F12_DatabaseError_RollsTheRunBack_AndASecondF12RunsAgain()
        Reserve(1, 11, Today, 150)
        Sql("ALTER TABLE LSIIRE RENAME TO LSIIRE_OFF")
        Start()
        Dim win As String = WaitTop(Title)
        Press(win, "F12")
        Answer("Stubs")
        Answer()
        Assert.That(Prices(), [Is].EqualTo(Unchanged))
        Assert.That(Rows("SELECT * FROM SSYOHN"), [Is].Empty)
        Assert.That(Log(), Does.Contain("消費税価格変更処理　失敗しました。"))
        Sql("ALTER TABLE LSIIRE_OFF RENAME TO LSIIRE")
        Press(win, "F12")
        Answer()
        WaitText("消費税価格変更処理を終了しました。")
        Assert.That(Prices()(0), [Is].EqualTo("1,11,150.00"))
    End Sub

    ''' <summary>
    ''' Before noon, today's reservation for product 11 is due and tomorrow's for product 21 is not.
    ''' After noon the two dates swap. Either way, only product 11 may change, to 150.
    ''' </summary>
    <Test>
    Public Sub AutoRun_FromTheCommandLine_RunsForTodayOrAfterNoonTomorrow()
        Dim due As Boolean = Now.Hour < 12
        Reserve(1, 11, If(due, Today, Tomorrow), 150)
        Reserve(2, 21, If(due, Tomorrow, Today), 180)
        Start("1")
        Assert.That(Ended(), [Is].True)
        Assert.That(Prices(), [Is].EqualTo({"1,11,150.00", "1,12,100.00", "2,21,100.00", "3,31,100.00"}))
        Assert.That(Log(), Does.Contain("自動実行 ,消費税価格変更処理　終了しました"))
    End Sub

    ''' <summary>
    ''' Tests.exe runs the Host module, which sets the form's properties directly. The store range
    ''' is 2 to 3, so store 1 keeps 100. A fixed date keeps the result independent of the clock.
    ''' </summary>
    <Test>
    Public Sub Host_RunsForItsDateAndStoreRange()
        Reserve(1, 11, "20270105", 150)
        Reserve(2, 21, "20270105", 180)
        Reserve(3, 31, "20270105", 190)
        Start("20270105 2 3", "Tests.exe")
        Assert.That(Ended(), [Is].True)
        Assert.That(Prices(), [Is].EqualTo({"1,11,100.00", "1,12,100.00", "2,21,180.00", "3,31,190.00"}))
    End Sub
End Class
