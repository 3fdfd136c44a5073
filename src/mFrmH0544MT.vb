' Applies a consumption-tax price change to product records for a chosen store range, department
' range and date, either from the screen or unattended. Load opens or borrows the database
' connection, hands it and gobjCommDB to every helper object and subform, reads settings and
' company flags, loads or creates the XML screen definition and parses it into the shared item
' arrays, then defines gdtbMain keyed on TENPO and SYOHN. Shown configures gFrmプリント範囲, hooks its
' events and shows it modally; F12, or the auto-run path in gFrmプリント範囲_ShownGo, calls
' Fnc消費税価格変更_Go. That function has gFrm特別集計 gather candidate rows, keeps one row per store and
' product, sorts them, and in one transaction updates product, sent-product and optionally
' last-purchase data, committing only when every step returns True. Closing the print-range form
' closes this form, and FormClosed saves settings and releases the shared objects.
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Xml.Serialization
Imports clsCommDB.mclsCommDB
Imports clsSYSTM.mclsSYSTM
Imports clsSYOHN.mclsSYOHN
Imports clsSITZ.mclsSITZ
Imports clsSYOHN配列.mclsSYOHN配列
Imports clsIDOT.mclsIDOT
Imports clsSNAME.mclsSNAME
Imports cls共通処理.mcls共通処理
Imports frmMASTER_GET.mFrmMASTER_GET
Imports Frmプリント範囲.mFrmプリント範囲


Partial Public Class mFrmH0544MT

    ''' <summary>
    ''' Program id that prefixes most log lines this form writes; the screen header and the
    ''' per-record program id written to the database use gstrPGMID instead.
    ''' </summary>
    Const C_PGMID As String = "H0544MT"

    ''' <summary>
    ''' True only when Load opened the connection itself; subClose closes mcnnMate only in that
    ''' case, so a connection that was already open before Load is left to whoever opened it.
    ''' </summary>
    Private mblnDBOpen As Boolean

    ''' <summary>
    ''' Relative definition path; subXml_画面定義_Read appends it to the system directory or the
    ''' application path, and the leading backslash supplies the separator. The same relative path
    ''' is passed to gFrmプリント範囲 in Shown.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\H0544MT_価格変更実行.xml"
    ''' <summary>
    ''' Resolved full path of the definition file; when the file was not found, subXML_NoFile writes
    ''' its defaults to whatever path this holds.
    ''' </summary>
    Private mstrXml画面定義_File As String

    ''' <summary>
    ''' Used for both reading and writing the definition file, so a file written by subXML_NoFile
    ''' reads back with the same encoding.
    ''' </summary>
    Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Deserialised screen definition; each field is one comma-separated record that
    ''' subXml_to_項目Data splits and parses into the shared item arrays.
    ''' </summary>
    Public mXml画面定義 As XmlData = Nothing

    ''' <summary>
    ''' XmlSerializer maps each field to an XML element of the same name, so renaming a field stops
    ''' existing files from filling it. A field whose element is absent stays Nothing, which
    ''' subXml_to_項目Data tolerates only for Xml年月日５, Xml店舗１ and Xmlテンダー.
    ''' </summary>
    Public Structure XmlData
        Dim Xml名称 As String
        Dim Xmlタイトル As String
        Dim Xml店舗 As String
        Dim Xml年月 As String
        Dim Xml日付 As String
        Dim Xml大分類 As String
        Dim Xml分類 As String
        Dim Xml部門 As String
        Dim Xml仕入先 As String
        Dim Xmlメーカー As String
        Dim Xml商品 As String
        Dim Xml得意先 As String
        Dim Xml担当者 As String
        Dim Xmlクラス As String
        Dim Xml委託 As String
        Dim Xmlレポート As String
        Dim Xmlレジ As String
        Dim Xml品番 As String
        Dim Xmlカラー As String
        Dim Xmlサイズ As String
        Dim Xml季節 As String
        Dim Xml年月日 As String
        Dim Xml年月日２ As String
        Dim Xml年月日３ As String
        Dim Xml年月日４ As String
        Dim Xml年月日５ As String
        Dim Xml店舗１ As String
        Dim Xmlテンダー As String
        Dim Xmlチェック1 As String
        Dim Xmlチェック2 As String
        Dim Xmlラジオ1 As String
        Dim Xmlラジオ2 As String
        Dim Xmlラジオ3 As String
        Dim Xml帳票ヘッダーA As String
        Dim Xml帳票ヘッダーB As String
        Dim Xml帳票ヘッダーC As String
        Dim Xml帳票ヘッダーD As String
        Dim Xmlプリンター As String
    End Structure

    ''' <summary>
    ''' Built once for XmlData and used both to read the file and to write the defaults.
    ''' </summary>
    Private serializer As XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(XmlData))

    Private mdecRec_Cnt As Decimal = 0
    Private mdecRec_Cnt_M As Decimal = 0
    Private mdecRec_Cnt_T As Decimal = 0
    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer
    Private mstrCommand As String

    Private mintStepCo As Integer
    Private mintZan_S As Integer
    Private mintKYAKU As Integer
    Private mintHenpin As Integer
    Private mintTax As Integer
    Private mintSonota As Integer
    Private mintHarai As Integer
    Private mintZan_E As Integer

    ''' <summary>
    ''' Store range shown in the From/To boxes when the print-range form opens; it is 0 to 99999
    ''' unless PintTenpo_S or PintTenpo_E set other values before then.
    ''' </summary>
    Private mintTENPO_S As Integer = 0
    Private mintTENPO_E As Integer = 99999

    Private mintdate As Integer
    Private mintCd_S As Integer
    Private mintCd_E As Integer
    Private mblnSyohn_get As Boolean
    Private mblnSSyohn_get As Boolean
    Private mintTenpo As Integer
    Private mlngJan As Long
    Private mdecWARITU As Decimal
    Private mintBaihn As Integer
    Private mintSyohnUP As Integer
    Private mintSSyohnUp As Integer
    Private mintHasu As Integer

    Private mintTaxRitu As Integer

    '**************************************************************
    '**   メインルーチン
    '**************************************************************
    Shared Sub Main()
        ' The form is the application's main window: Load runs before Shown, and the message loop
        ' ends when this form closes.
        System.Windows.Forms.Application.Run(New mFrmH0544MT)
    End Sub

    '**************************************************************
    '*   初期処理
    '**************************************************************

    Private Sub mFrmH0544MT_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' All cleanup is in subClose, which runs once the form has closed.
        subClose()

    End Sub

    Private Sub subClose()

        ' These values are written into the shared settings before psb共通終了 is called, so that call
        ' sees the operator, operator level and last CSV write path as they stand at exit. "00000"
        ' pads the operator, so 42 becomes 00042.
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        gobjCommDB.psb共通終了()

        ' The connection is closed only when mblnDBOpen shows that Load opened it.
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If

        ' After these assignments the shared objects are Nothing, so no code may use them once
        ' subClose has run.
        gobjCommDB = Nothing
        gobjSystm = Nothing
        gobjSyohn配列 = Nothing
        gFrmMs_Get = Nothing
        gFrmプリント範囲 = Nothing
        gFrm特別集計 = Nothing
        gobjIDOT = Nothing
        gobjSITZ = Nothing

        Exit Sub
    End Sub

    ''' <summary>
    ''' Load fixes the order the rest depends on: common start, connection, wiring of helpers,
    ''' settings, company flags, command line, screen definition, system master, and finally the
    ''' gdtbMain schema.
    ''' </summary>
    Private Sub mFrmH0544MT_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim intAUTOFLAG As Integer

        intAUTOFLAG = 0
        gstrVER = "Ver " + Me.ProductVersion
        gstrAPL_PATH = Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH

        ' gblnAutoRun is True here only if a caller set PblnAutoRun before the form loaded; the
        ' command-line check in subCommand_処理 runs later, in Shown, so it cannot affect this flag.
        If gblnAutoRun = True Then
            intAUTOFLAG = 1
        End If

        ' A failed common start shows a message, and End stops the process at once.
        If gobjCommDB.pfc共通開始(intAUTOFLAG) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        '**************************************************************
        '** オラクルDBのオープン
        '**************************************************************
        If mcnnMate.State = ConnectionState.Closed Then
            ' When the shared connection is closed, this form opens one through gobjCommDB and
            ' takes ownership. When it is already open, that connection is given to gobjCommDB and
            ' mblnDBOpen stays False. Failure to open stops the process, as a failed start does.
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            Else
                mcnnMate = gobjCommDB.mcnnMate
                mblnDBOpen = True
            End If
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        ' Every helper and subform gets the same connection, so all of them work on it;
        ' Fnc消費税価格変更_Go later begins its transaction on this connection and passes that
        ' transaction to gobjSyohn配列.
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn配列.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjSname.mcnnMate = gobjCommDB.mcnnMate
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate

        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate
        gFrm特別集計.gcnnMate = gobjCommDB.mcnnMate

        ' The helpers also share gobjCommDB, the same object whose settings Load reads below and
        ' whose messages and log calls this form uses.
        gobjSystm.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjSyohn配列.mobjcommDB = gobjCommDB
        gobjSname.mobjcommDB = gobjCommDB

        gFrmプリント範囲.gobjCommDB = gobjCommDB
        gFrm特別集計.gobjCommDB = gobjCommDB

        ' The database date and time at start are kept in gintSTART_Date and gintSTART_Time.
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        ' Each setting text goes through CInt, CLng or CBool. These throw on text that is not a
        ' number or a boolean, and such an exception leaves Load.
        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)

        gintIni複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_READ_Last)
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)

        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG

        gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
        gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)
        gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
        gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)
        gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)
        gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)

        gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
        gintIni履歴実行 = CInt(gobjCommDB.Xml初期設定.Xml履歴実行)
        gint最終仕入Set = CInt(gobjCommDB.Xml初期設定.Xml最終仕入Set)

        ' mintHasu stays 0 unless the system record for the company is found.
        mintHasu = 0
        With gobjSystm
            .subシステム_Clear_All()
            .mudtSYSTM(0).mintKAISYA = gintIni会社
            If .fncシステム_get() = True Then
                mintHasu = .mudtSYSTM(0).mintHASU
            End If
        End With

        ' Each block below reuses element 0 of mudtSNAME with the company, main code 999 and a
        ' different sub code. It resets its flag to 0 first and replaces it from VALUE1 or VALUE2
        ' only when fncその他名_get finds the record. Convert.ToInt32 rounds a decimal to the nearest
        ' integer with ties to even, so 1.5 gives 2 and 2.5 also gives 2.
        gintInType = 0
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 144
            If .fncその他名_get = True Then
                ' This global is set from the record, but Fnc消費税価格変更_Go gives gFrm特別集計.gintInType
                ' the value 544 directly.
                gintInType = Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)
            End If
        End With

        gintKAKU_U_DnFlag = 0
        gintKAKU_U_UpFlag = 0
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            ' Sub code 188 supplies one pair of flags, with VALUE1 going to the down flag and
            ' VALUE2 to the up flag; sub code 189 below follows the same pattern for the second
            ' pair.
            .mudtSNAME(0).mlngSUB = 188
            If .fncその他名_get = True Then
                gintKAKU_U_DnFlag = Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)  'Ver4.3.8 Add
                gintKAKU_U_UpFlag = Convert.ToInt32(.mudtSNAME(0).mdecVALUE2)  'Ver4.3.8 Add
            End If
        End With

        gintKAKU_D_DnFlag = 0
        gintKAKU_D_UpFlag = 0
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 189
            If .fncその他名_get = True Then
                gintKAKU_D_DnFlag = Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)  'Ver4.3.8 Add
                gintKAKU_D_UpFlag = Convert.ToInt32(.mudtSNAME(0).mdecVALUE2)  'Ver4.3.8 Add
            End If
        End With

        gintIDKIN_Cut = 0
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            ' Only VALUE2 of this record is used.
            .mudtSNAME(0).mlngSUB = 214
            If .fncその他名_get = True Then
                gintIDKIN_Cut = Convert.ToInt32(.mudtSNAME(0).mdecVALUE2)  'Ver4.3.8 Add
            End If
        End With

        gintSyohnTenpoLock = 0
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 40
            If .fncその他名_get = True Then
                gintSyohnTenpoLock = Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)  'Ver4.3.8 Add   店舗端末ロック 0:OFF   1:ON
            End If
        End With

        ' The lock flag is copied into gobjSyohn here and into gFrm特別集計 before each run, so both
        ' see the company setting.
        gobjSyohn.mintSyohnTenpoLock = gintSyohnTenpoLock

        '**************************************************************
        '** コマンドラインより情報取得
        '**    Command = 1 自動起動
        '**************************************************************
        mstrCommand = Command()


        '**************************************************************
        '** xml 画面定義読み込み                              **
        '***************************************************************
        subXml_画面定義_Read()

        '**************************************************************
        '** システムマスター情報取得
        '**************************************************************
        gobjSystm.subシステム_Clear_All()
        ' The period start and closing day from the system master go to gint期首 and gint締日. The
        ' return value of fncシステム_get is not checked here, so a missing record leaves the values
        ' element 0 held after subシステム_Clear_All.
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        ' Columns are defined once here; gdtbSub is cloned afterwards, so it gets the same columns
        ' and key but no rows.
        subMainDataTable_Set()
        gdtbSub = gdtbMain.Clone

    End Sub

    ''' <summary>
    ''' Shown configures gFrmプリント範囲, hooks its events, shows it modally and closes this form when it
    ''' returns.
    ''' </summary>
    Private Sub FrmH0544MT_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim Key_Inx As Integer

        ' While this flag is True, the radio and check-box change handlers do nothing, so change
        ' events raised while the print-range form is being configured are ignored.
        mblnFrmChg_Cancel = True

        With gFrmプリント範囲

            ' Ten events of the print-range form are routed to the handlers in the region below;
            ' Frmプリント範囲_Out carries the function-key number and drives the run.
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg


            .mstr画面定義_File = mstr画面定義_File

            ReDim .gudtCommandData(gudtCommandData.Length)

            .gudtCommandData = gudtCommandData

            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data

            ' Item 0 is the title record; its Memo1 field, trimmed at the end, becomes the header
            ' title, which in the built-in defaults is 消費税価格変更実行処理.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
            .CntHP.mcntHP_Init()
            ' Slots 0 to 8 hold the title, program id, version, and the store, terminal and
            ' operator labels each followed by its number; slot 11 holds the printer.
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrPGMID
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            ' "####0" prints numbers without leading zeros, so store 7 shows as 7; the operator
            ' slot is rewritten further down with "00000", so operator 42 ends up as 00042.
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")

            ' The printer slot is filled only when the definition names a printer; the built-in
            ' default leaves it empty.
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If

            .CntHP.mcntHP_Disp()

            .CntFP.mcntFP_Init()

            ' Each function-key slot gets an enable flag, a key label, a caption and colours; at
            ' this point only the first slot, 終了 and 実行 are enabled.
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(C_F終了) = True

            .CntFP.mcntFPstrL_NAME(C_F終了) = "F1"
            .CntFP.mcntFPstrB_NAME(C_F終了) = "終了"
            .CntFP.mcntFPcolBColor(C_F終了) = Color.LightCoral
            .CntFP.mcntFPcolFColor(C_F終了) = Color.Black

            .CntFP.mcntFPintF_FUNC(C_F中止) = False
            .CntFP.mcntFPstrL_NAME(C_F中止) = "F3"
            .CntFP.mcntFPstrB_NAME(C_F中止) = "中止"
            .CntFP.mcntFPcolBColor(C_F中止) = Color.LightPink
            .CntFP.mcntFPcolFColor(C_F中止) = Color.Red

            .CntFP.mcntFPintF_FUNC(C_F印刷) = False
            .CntFP.mcntFPstrL_NAME(C_F印刷) = "F5"
            .CntFP.mcntFPstrB_NAME(C_F印刷) = "表示"
            .CntFP.mcntFPcolBColor(C_F印刷) = gcolB表示
            .CntFP.mcntFPcolFColor(C_F印刷) = gcolF表示

            .CntFP.mcntFPintF_FUNC(C_F即印刷) = False
            .CntFP.mcntFPstrL_NAME(C_F即印刷) = "F6"
            .CntFP.mcntFPstrB_NAME(C_F即印刷) = "即印字"
            .CntFP.mcntFPcolBColor(C_F即印刷) = gcolB即印字
            .CntFP.mcntFPcolFColor(C_F即印刷) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(C_FＰＤＦ) = False
            .CntFP.mcntFPstrL_NAME(C_FＰＤＦ) = "F7"
            .CntFP.mcntFPstrB_NAME(C_FＰＤＦ) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(C_FＰＤＦ) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(C_FＰＤＦ) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(C_FＣＳＶ) = False
            .CntFP.mcntFPstrL_NAME(C_FＣＳＶ) = "F8"
            .CntFP.mcntFPstrB_NAME(C_FＣＳＶ) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(C_FＣＳＶ) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(C_FＣＳＶ) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(C_F実行) = True
            .CntFP.mcntFPstrL_NAME(C_F実行) = "F12"
            .CntFP.mcntFPstrB_NAME(C_F実行) = "実行"
            .CntFP.mcntFPcolBColor(C_F実行) = Color.White
            .CntFP.mcntFPcolFColor(C_F実行) = Color.Black

            .CntFP.mcntFPintF_FUNC(C_F担当) = False
            .CntFP.mcntFPstrL_NAME(C_F担当) = "F1 "
            .CntFP.mcntFPstrB_NAME(C_F担当) = "担当者"
            .CntFP.mcntFPcolBColor(C_F担当) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F担当) = Color.Black

            .CntFP.mcntFPintF_FUNC(C_F設定) = False
            .CntFP.mcntFPstrL_NAME(C_F設定) = "F5 "
            .CntFP.mcntFPstrB_NAME(C_F設定) = "設定"
            .CntFP.mcntFPcolBColor(C_F設定) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F設定) = Color.Black

            ' Copies the enable flags of keys 1 to 24 into Fkey, which the assignments below then
            ' override.
            For Key_Inx = 1 To 24
                .Fkey(Key_Inx) = .CntFP.mcntFPintF_FUNC(Key_Inx)
            Next

            .CntFP.cntsubFP_Disp(1)
            .mblnChk_Cancel = False

            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            ' After this block 終了, 中止, 実行, 担当 and 設定 are enabled and 印刷, 即印刷, ＰＤＦ and ＣＳＶ are
            ' disabled, whatever the flags above said; subFkey_Function applies them.
            .Fkey(C_F終了) = True
            .Fkey(C_F中止) = True
            .Fkey(C_F印刷) = False
            .Fkey(C_F即印刷) = False
            .Fkey(C_FＰＤＦ) = False
            .Fkey(C_FＣＳＶ) = False
            .Fkey(C_F実行) = True
            .Fkey(C_F担当) = True
            .Fkey(C_F設定) = True

            .subFkey_Function()

            ' gudtCommandData was filled from the command line during Load, so the auto-run
            ' decision can be made here, before ShowDialog, and gblnAutoRun is settled before the
            ' dialog and its events run.
            Call subCommand_処理()

            ' From here on, change events from the print-range form are handled.
            mblnFrmChg_Cancel = False

            ' Blocks until gFrmプリント範囲 closes, either through F1 in gFrmプリント範囲_Out or at the end of
            ' the auto-run path in gFrmプリント範囲_ShownGo.
            .ShowDialog()

            ' After an unattended run, mbln起動終了No_Log is set True before the form closes.
            If gblnAutoRun = True Then
                gobjCommDB.mbln起動終了No_Log = True
            End If

            ' Closing the main form ends Application.Run and raises FormClosed, which runs
            ' subClose.
            Me.Close()

        End With

    End Sub

    ''' <summary>
    ''' A first command-line token that is neither Nothing nor empty turns auto-run on. VB treats
    ''' Nothing and "" as equal in string comparison, and Split turns an empty command line into one
    ''' empty token, so an empty command line leaves auto-run off. A True already set through
    ''' PblnAutoRun is never cleared here.
    ''' </summary>
    Private Sub subCommand_処理()

        If gblnAutoRun = False Then

            If gudtCommandData(1).mstrConnand = Nothing Then
                gblnAutoRun = False
            Else
                gblnAutoRun = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reads every row of gFrm特別集計's output table in order and passes it to SubMain_Set, which
    ''' keeps only the first row for each store and product.
    ''' </summary>
    Private Sub SubdtbData_To_dtbMain()
        Dim Row As DataRow
        Dim i As Integer
        Dim Co As Integer

        'ﾃﾞｰﾀの整列
        With gFrm特別集計

            Co = .gdtbOutDataTable.Rows.Count
            For i = 0 To Co - 1 Step 1
                Row = .gdtbOutDataTable.Rows(i)
                SubMain_Set(Row)
            Next
        End With


    End Sub

    ''' <summary>
    ''' The source JAN becomes SYOHN, and the pair (TENPO, SYOHN) is looked up through gdtbMain's
    ''' primary key. When the pair already exists, the new row is ignored rather than added to the
    ''' old one: two source rows for store 1 and product 123 with UKIN 100 and then 110 leave 100 in
    ''' gdtbMain. CInt, CLng and CDec throw on DBNull, so every copied column must hold a value.
    ''' </summary>
    Private Sub SubMain_Set(ByVal Row As DataRow)
        Dim keys(1) As Object
        Dim tbl_row As DataRow
        Dim intTenpo As Integer
        Dim lngSyohnCd As Long

        intTenpo = CInt(Row("TENPO"))
        lngSyohnCd = CLng(Row("JAN"))

        keys(0) = intTenpo
        keys(1) = lngSyohnCd
        ' Rows.Find needs the key values in primary-key order, so keys(0) is the store and keys(1)
        ' the product.
        tbl_row = gdtbMain.Rows.Find(keys)

        If tbl_row Is Nothing Then
            tbl_row = gdtbMain.NewRow
            tbl_row("TENPO") = intTenpo
            tbl_row("SYOHN") = lngSyohnCd
            tbl_row("SIIRE") = CInt(Row("SIIRE"))
            tbl_row("URITAX") = CInt(Row("URITAX"))
            tbl_row("DKIN") = CDec(Row("DKIN"))
            tbl_row("DKINS") = CDec(Row("DKINS"))
            tbl_row("UKIN") = CDec(Row("UKIN"))
            tbl_row("UKINS") = CDec(Row("UKINS"))

            gdtbMain.Rows.Add(tbl_row)
        End If
    End Sub

    Private Sub SubMain_syohn_Zaiko(ByVal Row As DataRow)
        Dim keys(1) As Object
        Dim tbl_row As DataRow

        Dim decKOSU As Decimal
        Dim decDKEI As Decimal
        Dim intTENPO As Integer
        Dim lngSyohnCd As Long

        intTENPO = CInt(Row("GTENPO"))
        lngSyohnCd = CLng(Row("GSYOHN"))
        decKOSU = CDec(Row("TOT1_KOSU"))
        decDKEI = CDec(Row("TOT1_DKEI"))


        If decKOSU = 0 And decDKEI = 0 Then Exit Sub
        keys(0) = intTENPO
        keys(1) = lngSyohnCd
        tbl_row = gdtbMain.Rows.Find(keys)

        If tbl_row Is Nothing Then Exit Sub

        tbl_row("KOSU") = CDec(tbl_row("KOSU")) + decKOSU
        tbl_row("DKEI") = CDec(tbl_row("DKEI")) + decDKEI

    End Sub

    ''' <summary>
    ''' Store systems (SYS_TYPE 1) look in the system directory first and fall back to the
    ''' application path; other types use the application path only. For a store system with no file
    ''' in either place, the path is left at the application path, so subXML_NoFile writes the
    ''' defaults there.
    ''' </summary>
    Private Sub subXml_画面定義_Read()

        With gobjCommDB
            If .gintSYS_TYPE = 1 Then   'ストア
                mstrXml画面定義_File = .mstrSYSTEM_DIR + mstr画面定義_File

                If System.IO.File.Exists(mstrXml画面定義_File) = False Then
                    mstrXml画面定義_File = gstrAPL_PATH + mstr画面定義_File
                End If

            Else
                mstrXml画面定義_File = gstrAPL_PATH + mstr画面定義_File

            End If
        End With


        ' A file that exists is deserialised and parsed; a missing one is first created from
        ' built-in defaults and then parsed the same way.
        If System.IO.File.Exists(mstrXml画面定義_File) = True Then

            Dim objStreamReader As StreamReader
            Dim LoadData As New XmlData

            '読み込むファイルが既に存在していた場合は、ファイルを開く
            'また、UTF-8以外で作成されていた場合は、文字コードを指定する必要がある
            objStreamReader = New StreamReader(mstrXml画面定義_File, Shift_JIS)

            Try
                'シリアル化されたインスタンスを復元する
                mXml画面定義 = DirectCast(serializer.Deserialize(objStreamReader), XmlData)
                'ファイルを閉じる
                objStreamReader.Close()
                ' Parsing runs inside the Try, so a conversion error in any record, such as a
                ' non-numeric field, also reaches the Catch and ends the program.
                subXml_to_項目Data()

            Catch ex As Exception
                'ファイルを閉じる
                With gobjCommDB
                    ' A file that cannot be deserialised shows message 90 and ends the program, as
                    ' the other start-up failures do. No screen items are loaded in that case.
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                ' The reader may already have been closed in the Try; calling Close again on a
                ' StreamReader has no effect.
                objStreamReader.Close()
                End
                Exit Sub
            End Try
        Else
            ' The defaults are written to disk before parsing, so the next start finds a file.
            Call subXML_NoFile()
            Call subXml_to_項目Data()
        End If
    End Sub

    ''' <summary>
    ''' Fills every field with a built-in record and serialises the whole structure to the resolved
    ''' path, overwriting any file there. Item records hold a discarded first field, the eighteen
    ''' fields named in Xml名称 and a trailing empty field. Check-box and radio records follow their
    ''' own layout, and header records list column captions.
    ''' </summary>
    Private Sub subXML_NoFile()
        ' This record only names the columns of the item records; subXml_to_項目Data never parses
        ' it.
        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"

        mXml画面定義.Xmlタイトル = "Dummy,           ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,消費税価格変更実行処理                           ,                  ,"
        ' Traced through sub各項目定義変換処理: Flag 0001 makes the store item shown, so ToTxtFlag
        ' 000000001 is kept as 1; the range is 0 to 99999 and at most 5 bytes may be entered.
        mXml画面定義.Xml店舗 = "Dummy,店舗*:         ,0001,003,0220,0160,0002,0001,0003,00000,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"

        ' Items whose Flag is 0000, such as this one, get ToTxtFlag 0 whatever field 12 holds.
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0000,000,0220,0160,0000,0000,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        ' The date item is shown with ToTxtFlag 0, allows up to 10 bytes for text such as
        ' yyyy/MM/dd, and has 88888888 as its upper bound.
        mXml画面定義.Xml日付 = "Dummy,基準日付*:     ,0001,001,0220,0110,0001,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000088888888,0000000010,00000000,適用対象日付を設定してください。                                   ,                  ,"

        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0215,0000,0000,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0200,0000,0000,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        ' Among the input items, store, date and department are the only ones with Flag 0001,
        ' matching the boxes Fnc消費税価格変更_Go reads.
        mXml画面定義.Xml部門 = "Dummy,部門*:      　 ,0001,006,0220,0210,0003,0001,0005,00000,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0210,0000,0000,0008,00000,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,メーカー*: ,0000,008,0220,0350,0000,0000,0009,00000,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0415,0000,0000,0101,00000,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,顧客*:       ,0000,012,0220,0210,0000,0000,0022,00000,0000,得意先　              ,000000001,0000000000001,9999999999999,0000000005,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0310,0000,0000,0014,00000,0000,担当者　　            ,000000001,0000000000000,9999999999999,0000000013,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0220,0498,0000,0000,0023,00000,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"

        mXml画面定義.Xml委託 = "Dummy,取引区分 :     ,0000,019,0220,0260,0000,0000,0999,00000,0001,1:商品移動 3:部門振替 ,000000001,0000000000001,0000000000003,0000000001,00000000,取引区分を設定してください　０－９９。　             　　　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,管理番号 : ,0000,015,0220,0210,0000,0000,0999,00000,0000,伝票番号              ,000000001,000000000000 ,0000000999999,0000000006,00000000,管理番号を設定してください。　０－９９９９９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00000,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"

        ' The product-number range is text. InitFrom is a single space kept as it is, and InitTo
        ' is trimmed, so CLng is never applied to either.
        mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0000,021,0220,0260,0000,0000,0030,00000,0000,品番番号　            ,000000001, ,zzzzzzzzzzzzzzz,0000000015,00000000,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        mXml画面定義.Xmlカラー = "Dummy,会社*:   　　,0000,021,0220,0220,0000,0000,1391,00000,0000,会社　　　            ,000000001,0000000000000,0000000009999,0000000003,00000001,会社番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,船名*:   　　,0000,021,0220,0270,0000,0000,1392,00000,0000,船名　                ,000000001,0000000000000,0000000009999,0000000003,00000001,船名番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xml季節 = "Dummy,部署*:     　　,0000,021,0220,0320,0000,0000,1393,00000,0000,部署　　              ,000000001,0000000000000,0000000009999,0000000001,00000001,部署番号を設定してください。　　　　　　　　　　　　   ,                  ,"
        mXml画面定義.Xml年月日 = "Dummy,  伝票日付*: ,0000,001,0220,0410,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000010,00000000,伝票日付を設定してください。                                 ,                  ,"

        mXml画面定義.Xml年月日２ = "Dummy,売上期間*: ,0000,001,0220,0265,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,売上対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日５ = "Dummy,年月日５*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml店舗１ = "Dummy,移動先店舗*: ,0000,003,0220,0210,0000,0000,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,移動先店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xmlテンダー = "Dummy,テンダー*: ,0000,003,0220,0450,0000,0000,1307,00001,0000,テンダー              ,000000001,0000000000000,0000000000999,0000000003,00000000,テンダーを設定してください。　０－９９９                   ,                  ,"

        ' Check-box layout: field 1 is the flag, field 2 the group caption, fields 3 to 6 position
        ' and size, then eight groups of four fields (flag, X, Y, caption) at 7 to 38. A group
        ' flag of 0 reads as False, 1 as True, and 2 as True and initially checked.
        mXml画面定義.Xmlチェック1 = "Dummy,0,区分選択  　,220,500,590,062,1,100,024,取置中　,1,250,024,引渡済み,1,400,024,取消済み,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"

        ' Radio records share the check-box layout; field 0 is never read, so the full-width space
        ' before Dummy has no effect.
        mXml画面定義.Xmlラジオ1 = "　Dummy,0,商品明細印字,220,410,590,050,1,175,017,する　  ,1,350,017,しない  ,0,040,080,仕入数  ,0,040,105,仕入額  ,0,040,130,在庫数　,0,040,155,在庫額　        ,0,040,180,粗利益率,0,040,205,粗利益額,"
        mXml画面定義.Xmlラジオ2 = "　Dummy,0,横軸項目    ,820,360,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"
        mXml画面定義.Xmlラジオ3 = "　Dummy,0,店舗改頁    ,220,470,590,050,1,175,017,する　  ,1,350,017,しない  ,0,040,120,月　次  ,0,040,160,４半期  ,0,040,200,年　次  ,0,040,240,期間指定        ,0,588,014,box7,0,588,014,box8,"
        ' In header records field 0 is skipped and fields 1 to 30 are copied, so each record needs
        ' at least 31 comma-separated fields or the parser raises an index error.
        mXml画面定義.Xml帳票ヘッダーA = "帳表 ,番号,名称,開始日,終了日,品番,品番名称,ﾒｰｶｰ,ﾒｰｶｰ名称,売価(込),割引率,商品,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "CSV  ,店舗,店舗名称 ,番号,名称,開始日,終了日,品番,品番名称,ﾒｰｶｰ,ﾒｰｶｰ名称,売価(込),割引率,商品,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,合計数量,合計金額,入金１,金額１,入金２,金額２,入金３,金額３,入金４,金額４,入金５,金額５,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        ' An empty printer name leaves the header's printer slot untouched in Shown and sets
        ' gstrPrinterNm to empty.
        mXml画面定義.Xmlプリンター = ""


        '書き込むファイルが既に存在している場合は、上書きする
        Dim objStreamWriter As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)

        'シリアル化し、XMLファイルに書き込む
        serializer.Serialize(objStreamWriter, mXml画面定義)
        'ファイルを閉じる
        objStreamWriter.Close()

        Exit Sub

    End Sub

    ''' <summary>
    ''' Splits each record on commas and hands the pieces to the parser for its kind, together with
    ''' the slot constant that says where it goes; item slot 0 is the title. Split keeps empty
    ''' fields, so field positions never shift.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        Dim strData() As String
        ' Name,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents,ToTxtFlag,InitFrom,InitTo,NnsMaxByte,CopyFlag,Memo1,Meno2

        gudt項目Data(0).mintHome = 14

        strData = Split(mXml画面定義.Xmlタイトル, ",")
        Call sub各項目定義変換処理(strData, 0)

        strData = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strData, C_店舗)

        strData = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(strData, C_年月)

        strData = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(strData, C_日付)

        strData = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(strData, C_大分)

        strData = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(strData, C_分類)

        strData = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strData, C_部門)

        strData = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strData, C_仕入先)

        strData = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strData, C_メーカー)

        strData = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strData, C_商品)

        strData = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strData, C_得意先)

        strData = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strData, C_担当者)

        strData = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(strData, C_クラス)

        strData = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strData, C_委託)

        strData = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(strData, C_レポート)

        strData = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strData, C_レジ)

        strData = Split(mXml画面定義.Xml品番, ",")
        Call sub各項目定義変換処理(strData, C_品番)

        strData = Split(mXml画面定義.Xmlカラー, ",")
        Call sub各項目定義変換処理(strData, C_カラー)

        strData = Split(mXml画面定義.Xmlサイズ, ",")
        Call sub各項目定義変換処理(strData, C_サイズ)

        strData = Split(mXml画面定義.Xml季節, ",")
        Call sub各項目定義変換処理(strData, C_季節)

        strData = Split(mXml画面定義.Xml年月日, ",")
        Call sub各項目定義変換処理(strData, C_年月日)

        strData = Split(mXml画面定義.Xml年月日２, ",")
        Call sub各項目定義変換処理(strData, C_年月日２)

        strData = Split(mXml画面定義.Xml年月日３, ",")
        Call sub各項目定義変換処理(strData, C_年月日３)

        strData = Split(mXml画面定義.Xml年月日４, ",")
        Call sub各項目定義変換処理(strData, C_年月日４)

        ' These three records are skipped when Nothing, as when a file lacks the element. An empty
        ' string compares equal to Nothing, so an empty element is skipped too, and the slot keeps
        ' its previous values.
        If mXml画面定義.Xml年月日５ = Nothing Then
        Else
            strData = Split(mXml画面定義.Xml年月日５, ",")
            Call sub各項目定義変換処理(strData, C_年月日５)
        End If

        If mXml画面定義.Xml店舗１ = Nothing Then
        Else
            strData = Split(mXml画面定義.Xml店舗１, ",")
            Call sub各項目定義変換処理(strData, C_店舗１)
        End If

        If mXml画面定義.Xmlテンダー = Nothing Then
        Else
            strData = Split(mXml画面定義.Xmlテンダー, ",")
            Call sub各項目定義変換処理(strData, C_テンダー)
        End If

        strData = Split(mXml画面定義.Xmlチェック1, ",")
        Call subチェックボックス定義変換処理(strData, C_チェック1)

        strData = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(strData, C_チェック2)

        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(strData, C_ラジオ1)

        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(strData, C_ラジオ2)

        strData = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(strData, C_ラジオ3)

        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー1)

        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー2)

        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー3)

        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー4)

        ' The printer name is passed on as read, even when empty.
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' mstrCommand was read in Load before this method ran. A command line of A,B puts A into
        ' command slot 1 and B into slot 2.
        strData = Split(mstrCommand, ",")
        subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub

    ''' <summary>
    ''' Needs at least 39 fields. Every group flag equal to 2 sets its checked flag, so several
    ''' boxes may start checked; the checked flags are only ever set True here, never cleared.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Name,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents,ToTxtFlag,InitFrom,InitTo,NnsMaxByte,CopyFlag,Memo1,Meno2

        With gudtチェックボックス項目Data(intI)

            .mintFlag = CInt(strData(1))              'フラグ
            .mstrGbxNm = strData(2)                   'チェックボックス　タイトル名称
            .mintLocationX = CInt(strData(3))         'チェックボックス　タイトル　左上から順x移動位置
            .mintLocationY = CInt(strData(4))         'チェックボックス　タイトル  左上から順y移動位置
            .mintSizeWidth = CInt(strData(5))         'チェックボックス　縦幅
            .mintSizeHeight = CInt(strData(6))        'チェックボックス　横幅

            .mblnchkNm1Flag = CBool(strData(7))       'チェックボックスタイトル名称
            .mintchkNm1_X = CInt(strData(8))          'チェックボックスタイトル　左上から順x移動位置
            .mintchkNm1_Y = CInt(strData(9))          'チェックボックスタイトル  左上から順y移動位置
            .mstrchkNm1 = strData(10).Trim

            .mblnchkNm2Flag = CBool(strData(11))      'チェックボックスタイトル名称
            .mintchkNm2_X = CInt(strData(12))         'チェックボックスタイトル　左上から順x移動位置
            .mintchkNm2_Y = CInt(strData(13))         'チェックボックスタイトル  左上から順y移動位置
            .mstrchkNm2 = strData(14).Trim

            .mblnchkNm3Flag = CBool(strData(15))      'チェックボックスタイトル名称
            .mintchkNm3_X = CInt(strData(16))         'チェックボックスタイトル　左上から順x移動位置
            .mintchkNm3_Y = CInt(strData(17))         'チェックボックスタイトル  左上から順y移動位置
            .mstrchkNm3 = strData(18).Trim

            .mblnchkNm4Flag = CBool(strData(19))      'チェックボックスタイトル名称
            .mintchkNm4_X = CInt(strData(20))         'チェックボックスタイトル　左上から順x移動位置
            .mintchkNm4_Y = CInt(strData(21))         'チェックボックスタイトル  左上から順y移動位置
            .mstrchkNm4 = strData(22).Trim


            .mblnchkNm5Flag = CBool(strData(23))      'チェックボックスタイトル名称
            .mintchkNm5_X = CInt(strData(24))         'チェックボックスタイトル　左上から順x移動位置
            .mintchkNm5_Y = CInt(strData(25))         'チェックボックスタイトル  左上から順y移動位置
            .mstrchkNm5 = strData(26).Trim


            .mblnchkNm6Flag = CBool(strData(27))      'チェックボックスタイトル名称
            .mintchkNm6_X = CInt(strData(28))         'チェックボックスタイトル　左上から順x移動位置
            .mintchkNm6_Y = CInt(strData(29))         'チェックボックスタイトル  左上から順y移動位置
            .mstrchkNm6 = strData(30).Trim

            .mblnchkNm7Flag = CBool(strData(31))      'チェックボックスタイトル名称
            .mintchkNm7_X = CInt(strData(32))         'チェックボックスタイトル　左上から順x移動位置
            .mintchkNm7_Y = CInt(strData(33))         'チェックボックスタイトル  左上から順y移動位置
            .mstrchkNm7 = strData(34).Trim


            .mblnchkNm8Flag = CBool(strData(35))      'チェックボックスタイトル名称
            .mintchkNm8_X = CInt(strData(36))         'チェックボックスタイトル　左上から順x移動位置
            .mintchkNm8_Y = CInt(strData(37))         'チェックボックスタイトル  左上から順y移動位置
            .mstrchkNm8 = strData(38).Trim

            ' CInt on the flag text tells 2 apart from 1, which CBool cannot do, because both give
            ' True.
            If CInt(strData(7)) = 2 Then
                .mblnchkNm1_Chk = True
            End If
            If CInt(strData(11)) = 2 Then
                .mblnchkNm2_Chk = True
            End If
            If CInt(strData(15)) = 2 Then
                .mblnchkNm3_Chk = True
            End If
            If CInt(strData(19)) = 2 Then
                .mblnchkNm4_Chk = True
            End If

            If CInt(strData(23)) = 2 Then
                .mblnchkNm5_Chk = True
            End If

            If CInt(strData(27)) = 2 Then
                .mblnchkNm6_Chk = True
            End If

            If CInt(strData(31)) = 2 Then
                .mblnchkNm7_Chk = True
            End If

            If CInt(strData(35)) = 2 Then
                .mblnchkNm8_Chk = True
            End If

        End With


    End Sub

    ''' <summary>
    ''' Same layout as the check-box parser, but the ElseIf chain marks only the first group whose
    ''' flag is 2, so flags 1, 2, 2 mark only the second button.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Name,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents,ToTxtFlag,InitFrom,InitTo,NnsMaxByte,CopyFlag,Memo1,Meno2

        With gudtラジオボックス項目Data(intI)

            .mintFlag = CInt(strData(1))              'フラグ
            .mstrGbxNm = strData(2)                   'チェックボックス　タイトル名称
            .mintLocationX = CInt(strData(3))         'チェックボックス　タイトル　左上から順x移動位置
            .mintLocationY = CInt(strData(4))         'チェックボックス　タイトル  左上から順y移動位置
            .mintSizeWidth = CInt(strData(5))         'チェックボックス　縦幅
            .mintSizeHeight = CInt(strData(6))        'チェックボックス　横幅

            .mblnchkNm1Flag = CBool(strData(7))       'チェックボックスタイトル名称
            .mintchkNm1_X = CInt(strData(8))          'チェックボックスタイトル　左上から順x移動位置
            .mintchkNm1_Y = CInt(strData(9))          'チェックボックスタイトル  左上から順y移動位置
            .mstrchkNm1 = strData(10).Trim

            .mblnchkNm2Flag = CBool(strData(11))      'チェックボックスタイトル名称
            .mintchkNm2_X = CInt(strData(12))         'チェックボックスタイトル　左上から順x移動位置
            .mintchkNm2_Y = CInt(strData(13))         'チェックボックスタイトル  左上から順y移動位置
            .mstrchkNm2 = strData(14).Trim

            .mblnchkNm3Flag = CBool(strData(15))      'チェックボックスタイトル名称
            .mintchkNm3_X = CInt(strData(16))         'チェックボックスタイトル　左上から順x移動位置
            .mintchkNm3_Y = CInt(strData(17))         'チェックボックスタイトル  左上から順y移動位置
            .mstrchkNm3 = strData(18).Trim

            .mblnchkNm4Flag = CBool(strData(19))      'チェックボックスタイトル名称
            .mintchkNm4_X = CInt(strData(20))         'チェックボックスタイトル　左上から順x移動位置
            .mintchkNm4_Y = CInt(strData(21))         'チェックボックスタイトル  左上から順y移動位置
            .mstrchkNm4 = strData(22).Trim


            .mblnchkNm5Flag = CBool(strData(23))      'チェックボックスタイトル名称
            .mintchkNm5_X = CInt(strData(24))         'チェックボックスタイトル　左上から順x移動位置
            .mintchkNm5_Y = CInt(strData(25))         'チェックボックスタイトル  左上から順y移動位置
            .mstrchkNm5 = strData(26).Trim


            .mblnchkNm6Flag = CBool(strData(27))      'チェックボックスタイトル名称
            .mintchkNm6_X = CInt(strData(28))         'チェックボックスタイトル　左上から順x移動位置
            .mintchkNm6_Y = CInt(strData(29))         'チェックボックスタイトル  左上から順y移動位置
            .mstrchkNm6 = strData(30).Trim

            .mblnchkNm7Flag = CBool(strData(31))      'チェックボックスタイトル名称
            .mintchkNm7_X = CInt(strData(32))         'チェックボックスタイトル　左上から順x移動位置
            .mintchkNm7_Y = CInt(strData(33))         'チェックボックスタイトル  左上から順y移動位置
            .mstrchkNm7 = strData(34).Trim


            .mblnchkNm8Flag = CBool(strData(35))      'チェックボックスタイトル名称
            .mintchkNm8_X = CInt(strData(36))         'チェックボックスタイトル　左上から順x移動位置
            .mintchkNm8_Y = CInt(strData(37))         'チェックボックスタイトル  左上から順y移動位置
            .mstrchkNm8 = strData(38).Trim

            If CInt(strData(7)) = 2 Then
                .mblnchkNm1_Chk = True
            ElseIf CInt(strData(11)) = 2 Then
                .mblnchkNm2_Chk = True
            ElseIf CInt(strData(15)) = 2 Then
                .mblnchkNm3_Chk = True
            ElseIf CInt(strData(19)) = 2 Then
                .mblnchkNm4_Chk = True
            ElseIf CInt(strData(23)) = 2 Then
                .mblnchkNm5_Chk = True
            ElseIf CInt(strData(27)) = 2 Then
                .mblnchkNm6_Chk = True
            ElseIf CInt(strData(31)) = 2 Then
                .mblnchkNm7_Chk = True
            ElseIf CInt(strData(35)) = 2 Then
                .mblnchkNm8_Chk = True
            End If

        End With


    End Sub

    ''' <summary>
    ''' Fields 13 and 14 are read as text only for C_品番, whose range is not numeric. For every
    ''' other item, CLng throws when those fields are not numbers.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        ' Name,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents,ToTxtFlag,InitFrom,InitTo,NnsMaxByte,CopyFlag,Memo1,Meno2

        With gudt項目Data(intI)
            ' Field 0 is skipped and fields 1 to 18 are read, so a record needs at least 19
            ' fields. Name and note text keep their padding spaces.
            .mstrName = strData(1)                                  '０項目名称
            .mintFlag = CInt(strData(2))                            '１００（0:非表示。１：表示　２：表示のみ）
            .mintKey = CInt(strData(3))                             '３００（YES：１　NO：０）
            .mintPosX = CInt(strData(4))                            '４００
            .mintPosY = CInt(strData(5))                            '５００
            .mintIndex = CInt(strData(6))                           '６００
            .mintTabStop = CInt(strData(7))                         '７００
            .mintHome = CInt(strData(8))                            '８００（YES：１　NO：０）
            .mintOrder = CInt(strData(9))                           '９００
            .mintNoteFlag = CInt(strData(10))                       '１０００（YES：１　NO：０）
            .mstrNoteContents = strData(11)                         '１１００

            ' The to-text flag is honoured only for shown items (Flag 1); Flag 0 or 2 forces it to
            ' 0.
            If .mintFlag = 1 Then
                .mintToTxtFlag = CInt(strData(12))                     '１２００（YES：１　NO：０）
            Else
                .mintToTxtFlag = 0
            End If

            ' Of the two text bounds, only InitTo is trimmed.
            If intI = C_品番 Then
                .mstrInitFrom = strData(13)                    '１３００
                .mstrInitTo = strData(14).Trim                       '１４００
            Else
                .mlngInitFrom = CLng(strData(13))                    '１３００
                .mlngInitTo = CLng(strData(14))                       '１４００
            End If

            .mintNnsMaxByte = CInt(strData(15))                     '１５００
            .mintCopyFlag = CInt(strData(16))                       '１６００
            .mstrMemo1 = strData(17)                       '１７００
            .mstrMemo2 = strData(18)                       '１８００

        End With


    End Sub

    ''' <summary>
    ''' Only the first five tokens are stored, in command slots 1 to 5; slot 0 is never written, and
    ''' further tokens are ignored.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim i As Integer

        For i = 0 To strData.GetUpperBound(0)
            Select Case i
                Case 0
                    ' The first token alone decides auto-run in subCommand_処理.
                    gudtCommandData(1).mstrConnand = strData(0)
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)
                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)
                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Copies fields 1 to 30 into the thirty header names of the given slot; field 0 is ignored.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)
            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)
        End With

    End Sub

    ''' <summary>
    ''' Must be set before the form loads to affect the auto flag passed to pfc共通開始; it is also the
    ''' first check in subCommand_処理.
    ''' </summary>
    Public WriteOnly Property PblnAutoRun() As Boolean
        Set(value As Boolean)
            gblnAutoRun = value
        End Set
    End Property

    ''' <summary>
    ''' Run date for unattended runs, as an eight-digit yyyyMMdd value; 0 lets subAutoRun_Date_check
    ''' choose from the clock.
    ''' </summary>
    Public WriteOnly Property PintRunDate() As Integer
        Set(value As Integer)
            gintDate = value
        End Set
    End Property

    ''' <summary>
    ''' Start and end of the store range placed in the screen's boxes by gFrmプリント範囲_ShownGo; the run
    ''' itself reads the boxes.
    ''' </summary>
    Public WriteOnly Property PintTenpo_S() As Integer
        Set(value As Integer)
            mintTENPO_S = value
        End Set
    End Property

    Public WriteOnly Property PintTenpo_E() As Integer
        Set(value As Integer)
            mintTENPO_E = value
        End Set
    End Property

    ''' <summary>
    ''' Runs the whole change: gathering rows, ordering them, then three database steps in one
    ''' transaction, with a six-step progress bar. Returns True only when no step failed, and writes
    ''' the messages and log lines for both outcomes.
    ''' </summary>
    Private Function Fnc消費税価格変更_Go() As Boolean
        Dim Ret As Boolean
        Dim intDate As Integer
        Dim Bumon_F As Integer
        Dim Bumon_T As Integer
        Dim TENPO_F As Integer
        Dim TENPO_T As Integer

        Dim sort As String

        Ret = True

        sort = " TENPO , SYOHN "
        With gFrmプリント範囲

            ' The progress total is set to 6 and the current step to 0; each stage advances the
            ' step, and step 6 is reached only on success.
            .CntFP.mcntFPintPbar(0) = 6
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.Refresh()

            ' Slashes are removed from the date text, so yyyy/MM/dd becomes the integer yyyyMMdd.
            ' CInt throws when a box holds text that is not a number, and the same applies to the
            ' store and department boxes.
            intDate = CInt(Replace(.txt日付From.Text, "/", ""))
            TENPO_F = CInt(.txt店舗From.Text)
            TENPO_T = CInt(.txt店舗To.Text)
            Bumon_F = CInt(.txt部門From.Text)
            Bumon_T = CInt(.txt部門To.Text)


            ' Emptied so that rows from an earlier run in the same session are not carried over.
            gdtbMain.Clear()
            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPstrMsg = "データー取得中です。"
            .CntFP.cntsubFP_Disp(5)
            .CntFP.Refresh()

            With gFrm特別集計

                ' gFrm特別集計 is given type 544, the same date for both bounds, and the store and
                ' department ranges from the screen.
                .gintSyohnTenpoLock = gintSyohnTenpoLock
                .gintInBaraType = 0     'Ver4.9 Add   0:差額算出しない　１：（総仕入額ー総値引額ー総売上額）　２：（総売上額－（総仕入額ー総値引額）
                .gintInType = 544   '***  0:得意先元帳　１：商品台帳  　　　　2:移動明細表  250:伝票No別商品売上一覧　251：科目別商品売上一覧表　５２２：科目別日計表　　　　　　　５２３：科目小計表
                .gblnInFrmDisp = True         '表示フラグ　true;表示　False:表示しない　　　
                .gintInTenpo_F = TENPO_F
                .gintInTenpo_T = TENPO_T
                .gintInDate_F = intDate
                .gintInDate_T = intDate
                .gintInBumon_F = Bumon_F
                .gintInBumon_T = Bumon_T

                ' Modal: the rows are collected only after gFrm特別集計 has closed.
                .ShowDialog()

                SubdtbData_To_dtbMain()

            End With

            ' The rows are put in TENPO then SYOHN order by importing them from a sorted view into
            ' an empty clone, which then replaces gdtbMain; the arrays built in the three update
            ' steps follow this order.
            Dim dv As DataView = gdtbMain.DefaultView
            Dim DT As DataTable = gdtbMain.Clone

            If Ret = True Then
                .CntFP.mcntFPintPbar(1) = 2
                .CntFP.cntsubFP_Disp(6)
                .CntFP.Refresh()

                dv.Sort = sort

                ' ImportRow copies each row's values into DT in the view's sorted order.
                For Each drv As DataRowView In dv
                    DT.ImportRow(drv.Row)
                Next

                gdtbMain.Clear()

                gdtbMain = DT

            End If

            ' A transaction is begun only when there are rows; with none, nothing is written and
            ' the no-change message is shown. The transaction is handed to gobjSyohn配列 for its
            ' updates.
            If Ret = True AndAlso gdtbMain.Rows.Count > 0 Then
                mtrnOracle = mcnnMate.BeginTransaction
                gobjSyohn配列.mtrnOracle = mtrnOracle
                .CntFP.mcntFPintPbar(1) = 3
                .CntFP.cntsubFP_Disp(6)

                .CntFP.mcntFPstrMsg = "商品更新中です。"
                .CntFP.cntsubFP_Disp(5)
                .CntFP.Refresh()

                ' The steps run in a fixed order: product, then sent product, then last purchase.
                ' Each runs only when the one before returned True, and any False skips the rest
                ' and the commit.
                If Fnc消費税価格変更実行_商品() = True Then

                    .CntFP.mcntFPintPbar(1) = 4
                    .CntFP.cntsubFP_Disp(6)

                    .CntFP.mcntFPstrMsg = "送信商品更新中です。"
                    .CntFP.cntsubFP_Disp(5)
                    .CntFP.Refresh()

                    If Fnc消費税価格変更実行_送信商品() = True Then

                        .CntFP.mcntFPintPbar(1) = 5
                        .CntFP.cntsubFP_Disp(6)

                        .CntFP.mcntFPstrMsg = "最終仕入更新中です。"
                        .CntFP.cntsubFP_Disp(5)
                        .CntFP.Refresh()

                        If Fnc消費税価格変更実行_最終仕入() = True Then
                        Else
                            Ret = False
                        End If
                    Else
                        Ret = False
                    End If
                Else
                    Ret = False
                End If
            End If


            If Ret = True Then

                .CntFP.mcntFPintPbar(1) = 6
                .CntFP.cntsubFP_Disp(6)
                .CntFP.Refresh()

                If gdtbMain.Rows.Count > 0 Then

                    ' This is the only commit, reached after all three steps returned True. The
                    ' log shows the row count with thousands separators, so 1234 rows appear as
                    ' 1,234.
                    mtrnOracle.Commit()
                    .CntFP.mcntFPstrMsg = "消費税価格変更処理を終了しました。"
                    gobjCommDB.psbログ出力(C_PGMID + ",消費税価格変更処理。" +
                                                   "対象商品数 : " + Format(gdtbMain.Rows.Count, "#,##0"))
                Else
                    .CntFP.mcntFPstrMsg = "消費税価格変更処理はありませんでした。"
                End If

                .CntFP.cntsubFP_Disp(5)
                .CntFP.Refresh()

            Else

                ' An interactive run shows a message box and logs; an unattended run only logs, so
                ' it never waits on a dialog.
                If gblnAutoRun = False Then
                    MsgBox("消費税価格変更処理　失敗しました。")
                    gobjCommDB.psbログ出力(C_PGMID + ",消費税価格変更処理　失敗しました。")
                Else
                    gobjCommDB.psbログ出力(C_PGMID + ",消費税価格変更処理　失敗しました。")
                End If

                Ret = False
            End If

        End With

        Return Ret
    End Function

    ''' <summary>
    ''' Fills gobjSyohn配列's parallel arrays with one index per gdtbMain row, using the same index in
    ''' every array, then calls FncSyohn_UpDate配列_F0544MT and returns its result. gintMax carries
    ''' the row count, and the caller runs this only when there is at least one row.
    ''' </summary>
    Private Function Fnc消費税価格変更実行_商品() As Boolean
        Dim Ret As Boolean
        Dim Row As DataRow
        Dim Co As Integer
        Dim i As Integer

        Ret = True

        Co = gdtbMain.Rows.Count

        With gobjSyohn配列
            .gblnAutoRun = gblnAutoRun
            .gintMax = Co

            ReDim .mintKAISYA(Co - 1)
            ReDim .mintHENDATE(Co - 1)
            ReDim .mintKOSDATE(Co - 1)
            ReDim .mintKOSTIME(Co - 1)
            ReDim .mintTNMTNO(Co - 1)
            ReDim .mstrPGMID(Co - 1)

            ReDim .mintTENPO(Co - 1)
            ReDim .mlngCD(Co - 1)
            ReDim .mintURITAX(Co - 1)
            ReDim .mdecDKIN(Co - 1)
            ReDim .mdecDKINS(Co - 1)
            ReDim .mdecUKIN(Co - 1)
            ReDim .mdecUKINS(Co - 1)


            For i = 0 To Co - 1 Step 1
                Row = gdtbMain.Rows(i)

                .mintKAISYA(i) = gintIni会社
                ' Now is read separately for each field of each row, so date and time stamps come
                ' from separate readings and can differ between rows of one run.
                .mintHENDATE(i) = CInt(Format(Now, "yyyyMMdd"))
                .mintKOSDATE(i) = CInt(Format(Now, "yyyyMMdd"))
                .mintKOSTIME(i) = CInt(Format(Now, "HHmmss"))
                .mintTNMTNO(i) = gintIni端末
                .mstrPGMID(i) = gstrPGMID

                .mintTENPO(i) = CInt(Row("TENPO"))
                .mlngCD(i) = CLng(Row("SYOHN"))
                .mintURITAX(i) = CInt(Row("URITAX"))
                .mdecDKIN(i) = CDec(Row("DKIN"))
                .mdecDKINS(i) = CDec(Row("DKINS"))
                .mdecUKIN(i) = CDec(Row("UKIN"))
                .mdecUKINS(i) = CDec(Row("UKINS"))
            Next

            ' Its result becomes this function's result and decides whether the sent-product step
            ' runs.
            Ret = .FncSyohn_UpDate配列_F0544MT()

        End With


        Return Ret
    End Function

    ''' <summary>
    ''' Does nothing and returns True unless gint最終仕入Set is 1. Otherwise it fills the arrays and
    ''' deletes, then inserts, last-purchase data.
    ''' </summary>
    Private Function Fnc消費税価格変更実行_最終仕入() As Boolean
        Dim Ret As Boolean
        Dim Row As DataRow
        Dim Co As Integer
        Dim i As Integer

        Ret = True

        Co = gdtbMain.Rows.Count

        If gint最終仕入Set = 1 Then

            With gobjSyohn配列
                .gblnAutoRun = gblnAutoRun
                .gintMax = Co

                ReDim .mintKAISYA(Co - 1)
                ReDim .mintKOSDATE(Co - 1)
                ReDim .mintKOSTIME(Co - 1)
                ReDim .mintTNMTNO(Co - 1)
                ReDim .mstrPGMID(Co - 1)

                ReDim .mintTENPO(Co - 1)
                ReDim .mlngCD(Co - 1)
                ReDim .mintSIIRE(Co - 1)
                ReDim .mintDATE(Co - 1)
                ReDim .mdecDKIN(Co - 1)
                ReDim .mdecDKINS(Co - 1)
                ReDim .mdecUKIN(Co - 1)
                ReDim .mdecUKINS(Co - 1)

                For i = 0 To Co - 1 Step 1
                    Row = gdtbMain.Rows(i)

                    .mintKAISYA(i) = gintIni会社
                    .mintKOSDATE(i) = CInt(Format(Now, "yyyyMMdd"))
                    .mintKOSTIME(i) = CInt(Format(Now, "HHmmss"))
                    .mintTNMTNO(i) = gintIni端末
                    .mstrPGMID(i) = gstrPGMID

                    .mintTENPO(i) = CInt(Row("TENPO"))
                    .mlngCD(i) = CLng(Row("SYOHN"))
                    .mintSIIRE(i) = CInt(Row("SIIRE"))
                    ' Every row gets the date from the screen's date box, the same date the
                    ' extraction used.
                    .mintDATE(i) = CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))
                    .mdecDKIN(i) = CDec(Row("DKIN"))
                    .mdecDKINS(i) = CDec(Row("DKINS"))
                    .mdecUKIN(i) = CDec(Row("UKIN"))
                    .mdecUKINS(i) = CDec(Row("UKINS"))
                Next

                ' The insert runs only after a successful delete; either failure returns False and
                ' skips the commit.
                If .FncLastSiire_Delete配列() = True Then
                    If .FncLasrSiire_Insert配列() = True Then
                    Else
                        Ret = False
                    End If
                Else
                    Ret = False
                End If

            End With
        End If

        Return Ret
    End Function

    ''' <summary>
    ''' Deletes, then inserts, sent-product data; the insert runs only after a successful delete.
    ''' Only the company, store and product-code arrays are resized here, so the other arrays of
    ''' gobjSyohn配列 keep what the product step left in them.
    ''' </summary>
    Private Function Fnc消費税価格変更実行_送信商品() As Boolean
        Dim Ret As Boolean
        Dim Row As DataRow
        Dim Co As Integer
        Dim i As Integer

        Ret = True

        Co = gdtbMain.Rows.Count

        With gobjSyohn配列
            .gblnAutoRun = gblnAutoRun
            .gintMax = Co

            ' ReDim without Preserve replaces each array with a new, empty one of the new size.
            ReDim .mintKAISYA(Co - 1)
            ReDim .mintTENPO(Co - 1)
            ReDim .mlngCD(Co - 1)

            For i = 0 To Co - 1 Step 1
                Row = gdtbMain.Rows(i)

                .mintKAISYA(i) = gintIni会社
                .mintTENPO(i) = CInt(Row("TENPO"))
                .mlngCD(i) = CLng(Row("SYOHN"))
            Next

            If .FncSSyohn_Delete配列() = True Then
                If .FncSSyohn_InsertSelect配列() = True Then
                Else
                    Ret = False
                End If
            Else
                Ret = False
            End If

        End With


        Return Ret
    End Function

    ''' <summary>
    ''' Defines the gdtbMain columns with a composite primary key on TENPO and SYOHN, which is the
    ''' order Rows.Find expects its key values in. It is called once from Load; adding a column
    ''' whose name already exists throws, so it cannot be run again on the same table.
    ''' </summary>
    Private Sub subMainDataTable_Set()
        '   Main画面テーブルの項目作成

        Dim keyCol(1) As DataColumn

        gdtbMain.Clear()

        ' 列の定義を作成
        keyCol(0) = gdtbMain.Columns.Add("TENPO", GetType(Int32))
        keyCol(1) = gdtbMain.Columns.Add("SYOHN", GetType(Int64))

        ' A row made with NewRow gets 0 in any column that is not set explicitly.
        gdtbMain.Columns("TENPO").DefaultValue = 0
        gdtbMain.Columns("SYOHN").DefaultValue = 0
        gdtbMain.PrimaryKey = keyCol

        gdtbMain.Columns.Add("SIIRE", GetType(Int32))
        gdtbMain.Columns("SIIRE").DefaultValue = 0

        gdtbMain.Columns.Add("URITAX", GetType(Int32))
        gdtbMain.Columns("URITAX").DefaultValue = 0

        gdtbMain.Columns.Add("DKIN", GetType(Decimal))
        gdtbMain.Columns("DKIN").DefaultValue = 0

        gdtbMain.Columns.Add("DKINS", GetType(Decimal))
        gdtbMain.Columns("DKINS").DefaultValue = 0

        gdtbMain.Columns.Add("UKIN", GetType(Decimal))
        gdtbMain.Columns("UKIN").DefaultValue = 0

        gdtbMain.Columns.Add("UKINS", GetType(Decimal))
        gdtbMain.Columns("UKINS").DefaultValue = 0

    End Sub

#Region "************ 共通メニューイベント **************************************************"

    '**********************************************************************************
    '   関数名 : Private Sub gFrm???_ShownGo()
    '   機能　 : フォーム画面表示　イベント処理
    '
    '**********************************************************************************

    Public Sub gFrmプリント範囲_ShownGo()
        '   Public  Event Frm???_ShownGo() は Main側にも　処理を書く

        With gFrmプリント範囲
            ' データエリア FROM・TO の表示
            .txt店舗From.Text = Format(mintTENPO_S, "0")
            ' The store range comes from mintTENPO_S and mintTENPO_E and is shown without padding,
            ' for example 99999.
            .txt店舗To.Text = Format(mintTENPO_E, "0")

            ' Interactively, the cursor goes to the date box. Unattended, the date is adjusted,
            ' the run starts at once, and the print-range form is closed, which returns control to
            ' Shown, which then closes this form.
            If gblnAutoRun = False Then
                '初期表示時のカーソル位置指定
                .txt日付From.SelectAll()
                .txt日付From.Focus()
            Else
                ' The no-log flag is cleared before and after the unattended run; Shown sets it
                ' True only after the dialog has closed.
                gobjCommDB.mbln起動終了No_Log = False  'Ver4.3.0 add
                Call subAutoRun_Date_check()

                Call subAutorun_実行処理()

                .mblnChk_Cancel = True

                gobjCommDB.mbln起動終了No_Log = False  'Ver4.3.0 add

                mblnFrmChg_Cancel = True
                ' The operator from the print-range form is kept so that subClose saves it.
                glngIni担当者 = .glngIni担当者
                .Close()
            End If

        End With

    End Sub

    ''' <summary>
    ''' When no run date was given (gintDate 0), a run after 12:00:00 moves the date on by one day:
    ''' 12:00:01 gives 120001, which is above 120000, while exactly 12:00:00 keeps the date. A given
    ''' date overrides the box, turning yyyyMMdd into yyyy/MM/dd.
    ''' </summary>
    Private Sub subAutoRun_Date_check()

        Dim T_Date As Date
        Dim intTime As Integer

        With gFrmプリント範囲
            ' CDate runs in both cases, so the box must already hold a valid date even when
            ' gintDate will replace it.
            T_Date = CDate(.txt日付From.Text)

            If gintDate = 0 Then
                intTime = CInt(Format(Now, "HHmmss"))

                If intTime > 120000 Then
                    .txt日付From.Text = Format(T_Date.AddDays(1), "yyyy/MM/dd")    '1日プラス
                End If
            Else
                .txt日付From.Text = Format(gintDate, "0000/00/00")
            End If

        End With
    End Sub

    '**********************************************************************************
    '   関数名 : Public Sub gFrm???_Out()
    '   機能　 : フォーム出口　イベント処理
    '
    '**********************************************************************************
    Public Sub gFrmプリント範囲_Out(ByVal e As Integer)   '   Public  Function Frmメニュー_Out() は Main側にも　処理を書く
        ' e is the function-key number.
        Dim Frm仕入設定 As FrmHACYU_設定

        ' Change events are suppressed while a key is handled, and the progress bar and message
        ' are reset before each key.
        mblnFrmChg_Cancel = True

        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            Select Case e
                ' Opens the settings dialog modally and redraws the function keys after it closes.
                Case C_F設定
                    Frm仕入設定 = New FrmHACYU_設定
                    Frm仕入設定.ShowDialog()
                    Frm仕入設定 = Nothing

                    .CntFP.cntsubFP_Disp(1)

                ' Saves the operator shown on the print-range form before closing it, which ends
                ' the ShowDialog in Shown.
                Case C_F終了
                    mblnFrmChg_Cancel = True
                    glngIni担当者 = .glngIni担当者
                    .Close()

                Case C_F中止
                    mblnFrmChg_Cancel = True

                Case C_F実行
                    ' Fnc実行条件チェック returns True in every case, so F12 always goes ahead. Message 37
                    ' is only placed in the status area, and Sub実行処理 starts straight afterwards
                    ' without waiting for an answer.
                    If Fnc実行条件チェック() = True Then
                        With gobjCommDB
                            If .FncGET_MSG(37, 37) = True Then   'データを更新しますか？
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            gFrmプリント範囲.CntFP.Refresh()
                        End With

                        Call Sub実行処理()
                    End If

            End Select
            ' Both flags are reset after every key, so change events are handled again while the
            ' dialog stays open.
            .mblnChk_Cancel = False

            mblnFrmChg_Cancel = False
        End With
    End Sub

    '**********************************************************************************
    '   関数名 : Public Sub gFrm???_TxtIn(ByVal e as Integer)
    '   機能　 : テキストエンター　イベント処理
    '
    '**********************************************************************************

    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)   '   Public  Event gFrm???_TxtIn() は Main側にも　処理を書く

        Select Case e
            Case 27


        End Select
    End Sub

    '**********************************************************************************
    '   関数名 : Public Sub gFrm???_Lost(ByVal e as Integer)　　 　Ｔag位置移動して数量決定
    '   機能　 : テキストLOSTフォーカス時　　　イベント処理
    '
    '   返り値 : なし
    '**********************************************************************************
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)    '   Public  Event gFrm???_Lost() は Main側にも　処理を書く
        With gFrmプリント範囲

        End With
    End Sub

    '**********************************************************************************
    '   関数名 : Public Sub gFrmメニュー_TxtChg(ByVal e as Integer)
    '   機能　 : テキストチェンジ時　イベント処理
    '
    '   返り値 : なし
    '**********************************************************************************
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)  '   Public  Event gFrmメニュー_TxtChg() は Main側にも　処理を書く

    End Sub

    '**********************************************************************************
    '   関数名 : Public Sub gFrm???_Rbn1Chg(ByVal e as Integer)
    '   機能　 : ラジオボタン１　選択時　イベント処理
    '
    '   返り値 : なし
    '**********************************************************************************

    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)    'Public  Event gFrm???_Rbn1Chg() は Main側にも　処理を書く
        If mblnFrmChg_Cancel = False Then
            With gFrmプリント範囲

                Select Case e
                    Case 1

                    Case 2

                    Case 3

                    Case 4

                    Case 5

                End Select
            End With
        End If
    End Sub

    '**********************************************************************************
    '   関数名 : Public Sub gFrm???_Rbn2Chg(ByVal e as Integer)
    '   機能　 : ラジオボタン２　選択時　イベント処理
    '
    '   返り値 : なし
    '**********************************************************************************
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)    'Public  Event gFrm???_Rbn2Chg() は Main側にも　処理を書く
        If mblnFrmChg_Cancel = False Then
            With gFrmプリント範囲

                Select Case e
                    Case 1

                    Case 2

                    Case 3

                    Case 4

                    Case 5

                End Select
            End With
        End If
    End Sub

    '**********************************************************************************
    '   関数名 : Public Sub gFrm???_Rbn3Chg(ByVal e as Integer)
    '   機能　 : ラジオボタン３　選択時　イベント処理
    '
    '   返り値 : なし
    '**********************************************************************************
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)    'Public  Event gFrm???_Rbn3Chg() は Main側にも　処理を書く
        If mblnFrmChg_Cancel = False Then
            Select Case e
                Case 4

                Case 5

                Case 1

                Case 2

                Case 3

            End Select
        End If
    End Sub

    '**********************************************************************************
    '   関数名 : Public Sub gFrm???_Chk1(ByVal e as Integer)
    '   機能　 : チェックボックス１　選択時　イベント処理
    '
    '   返り値 : なし
    '**********************************************************************************
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)    'Public  Event gFrm???_Chk1Chg() は Main側にも　処理を書く
        If mblnFrmChg_Cancel = False Then
            Select Case e
                Case 4

                Case 5

                Case 1

                Case 2

                Case 3

            End Select
        End If
    End Sub

    '**********************************************************************************
    '   関数名 : Public Sub gFrm???_Chk2(ByVal e as Integer)
    '   機能　 : チェックボックス２　選択時　イベント処理
    '
    '   返り値 : なし
    '**********************************************************************************
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)    'Public  Event gFrm???_Chk2Chg() は Main側にも　処理を書く
        If mblnFrmChg_Cancel = False Then
            Select Case e
                Case 4

                Case 5

                Case 1

                Case 2

                Case 3

            End Select
        End If
    End Sub

    Private Sub Sub日付設定処理()
        Dim intDD As Integer
        Dim intYYYYMM_F As Integer

        With gFrmプリント範囲
            intYYYYMM_F = CInt(Replace(.txt年月From.Text, "/", ""))
            intDD = CInt(.txtレポートFrom.Text)


            If intDD = 88 Then
                .txt年月To.Text = .txt年月From.Text
                .txt日付From.Visible = True
                .cbo日付From.Visible = True

                gobj日付管理.mint週開始 = gintIni週開始曜日
                gobj日付管理.mint期首 = gint期首
                gobj日付管理.mint締日 = gint締日

                .subSYyyyMm_To_SDate()
                .subEYyyyMm_To_EDate()

            Else

                Call subTxT日付To_Set(intDD)
                .txt日付From.Visible = False
                .cbo日付From.Visible = False

            End If
        End With

    End Sub

    Private Sub subTxT日付To_Set(ByVal intDD As Integer)
        Dim wrk年月日 As Date
        Dim 月末 As Integer
        Dim S_Date As Integer

        S_Date = CInt(Replace(gFrmプリント範囲.txt年月From.Text, "/", ""))
        wrk年月日 = CDate(Format((S_Date * 100) + 1, "0000/00/00"))
        月末 = Date.DaysInMonth(wrk年月日.Year, wrk年月日.Month)

        With gFrmプリント範囲
            If intDD = 99 Then
                .txt日付To.Text = Format((S_Date * 100) + 月末, "0000/00/00")
            Else
                .txt日付To.Text = Format((S_Date * 100) + intDD, "0000/00/00")
            End If
        End With
    End Sub

    Private Function Fnc実行条件チェック() As Boolean
        Dim Ret As Boolean

        Ret = True

        Return Ret

    End Function

    ''' <summary>
    ''' Interactive run: logs the start, and on success shows a message box and logs the end; the
    ''' failure message comes from Fnc消費税価格変更_Go.
    ''' </summary>
    Private Sub Sub実行処理()

        With gFrmプリント範囲
            gobjCommDB.psbログ出力(C_PGMID + "消費税価格変更処理　開始しました。")
            If Fnc消費税価格変更_Go() = True Then
                MsgBox("消費税価格変更処理　終了しました。")
                gobjCommDB.psbログ出力(C_PGMID + ",消費税価格変更処理　終了しました。")
            End If
        End With

    End Sub

    ''' <summary>
    ''' Unattended run: the same work with log lines only, and no message box from this method.
    ''' </summary>
    Private Sub subAutorun_実行処理()

        With gFrmプリント範囲
            gobjCommDB.psbログ出力(C_PGMID + ",自動実行 ,消費税価格変更処理　開始しました。")

            If Fnc消費税価格変更_Go() = True Then
                gobjCommDB.psbログ出力(C_PGMID + ",自動実行 ,消費税価格変更処理　終了しました")
            End If
        End With

    End Sub
#End Region

End Class     '  @Frm???　クラスの終わり
