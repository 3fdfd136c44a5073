' Holds program-wide state for the H0544MT forms: an item record type, setting values, key-slot
' and item codes, helper objects, an Oracle connection, colours and DataTables. Because everything
' is Public in a Module, every form reads and writes the same copies without passing them around.
' For example, FrmHACYU_設定 shows gobjPassWord and compares its result with gintIniSuperPassWord.
' Fields declared with New are created once for the module, while the unsized array and the
' transaction start empty and must be set before use.
Option Explicit On

Module ModH0544MT_Main
    ''' <summary>
    ''' Amount fields come in _O and _N pairs for four amount kinds, all Decimal, while codes are
    ''' Integer and lngJAN is Long. Because this is a Structure, copying a value copies every field.
    ''' </summary>
    Public Structure Data
        Dim intTenpoG As Integer
        Dim intTenpo As Integer
        Dim intKubn As Integer
        Dim lngJAN As Long
        Dim decUkin_O As Decimal
        Dim decUkin_N As Decimal

        Dim decUkinS_O As Decimal
        Dim decUkinS_N As Decimal
        Dim decDkin_O As Decimal
        Dim decDkin_N As Decimal
        Dim decDkinS_O As Decimal
        Dim decDkinS_N As Decimal

        Dim strMemo As String
        Dim intTaisyo As Integer
        Dim intBumon As Integer

        Dim intSiire As Integer
        Dim intMaker As Integer
        Dim strHinban As String
        Dim strColor As String
        Dim strSsize As String
        Dim intColono As Integer
        Dim intSizeno As Integer
        Dim intkisetu As Integer

        Dim intSougaku As Integer
        Dim intCyouai As Integer

    End Structure

    ''' <summary>
    ''' Holds one integer, intTenpo; gTenpo_Item is an array of these records.
    ''' </summary>
    Public Structure Tenpodata
        Dim intTenpo As Integer
    End Structure

    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintIni複数起動 As Integer       '背景色を変える
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String                'LOG書込用パス
    Public gstrIniLOG As String                     'LOG書込用パス
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    ''' <summary>
    ''' Compared with gobjPassWord.mintPassWord in FrmHACYU_設定, and any other value closes that
    ''' form.
    ''' </summary>
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    '=======追加分20170209==================Start
    Public gintIni週開始曜日 As Integer
    '=========================================End
    '=======追加分20170228==================Start
    Public gintIni履歴実行 As Integer
    '=========================================End
    'No.3256 2018/4/25 追加----- スタート -----
    Public gint最終仕入Set As Integer
    'No.3256 2018/4/25 追加----- エンド -----

    Public gstrAPL_PATH As String
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer

    ''' <summary>
    ''' Function-key slot numbers. In FrmHACYU_設定, F1 to F12 map to slots 1 to 12, so C_F担当 (13) and
    ''' C_F設定 (17) lie above what a plain key press there produces.
    ''' </summary>
    Public Const C_F終了 As Integer = 1
    Public Const C_F中止 As Integer = 3
    Public Const C_F印刷 As Integer = 5
    Public Const C_F即印刷 As Integer = 6
    Public Const C_FＰＤＦ As Integer = 7
    Public Const C_FＣＳＶ As Integer = 8
    Public Const C_F実行 As Integer = 12
    Public Const C_F担当 As Integer = 13
    Public Const C_F設定 As Integer = 17
    ''' <summary>
    ''' Item codes use their own numbering apart from the key slots, so C_店舗 and C_F終了 are both 1.
    ''' Both sets are plain Integer, so nothing stops one being passed where the other is expected.
    ''' </summary>
    Public Const C_店舗 As Integer = 1
    Public Const C_年月 As Integer = 2
    Public Const C_日付 As Integer = 3
    Public Const C_大分 As Integer = 4
    Public Const C_分類 As Integer = 5
    Public Const C_部門 As Integer = 6
    Public Const C_仕入先 As Integer = 7
    Public Const C_メーカー As Integer = 8
    Public Const C_商品 As Integer = 9
    Public Const C_得意先 As Integer = 10
    Public Const C_担当者 As Integer = 11
    ''' <summary>
    ''' 91 falls outside the running sequence, so it has no from/to pair below.
    ''' </summary>
    Public Const C_担当者変更 As Integer = 91
    Public Const C_クラス As Integer = 12
    Public Const C_委託 As Integer = 13
    Public Const C_レポート As Integer = 14
    Public Const C_レジ As Integer = 15
    Public Const C_品番 As Integer = 16
    Public Const C_カラー As Integer = 17
    Public Const C_サイズ As Integer = 18
    Public Const C_季節 As Integer = 19
    Public Const C_年月日 As Integer = 20
    Public Const C_年月日２ As Integer = 21
    Public Const C_年月日３ As Integer = 22
    Public Const C_年月日４ As Integer = 23
    Public Const C_年月日５ As Integer = 24
    ''' <summary>
    ''' No item code here uses 25 or 26; 27 and 28 follow after that gap.
    ''' </summary>
    Public Const C_店舗１ As Integer = 27
    Public Const C_テンダー As Integer = 28

    ''' <summary>
    ''' Each item n has a from-key 2n-1 (F) and a to-key 2n (T). For example, C_部門 is 6, so C_部門F is
    ''' 11 and C_部門T is 12. The pattern runs up to C_年月日４ (23 gives 45 and 46), and does not cover
    ''' C_担当者変更, C_年月日５, C_店舗１ or C_テンダー.
    ''' </summary>
    Public Const C_店舗F As Integer = 1
    Public Const C_年月F As Integer = 3
    Public Const C_日付F As Integer = 5
    Public Const C_大分F As Integer = 7
    Public Const C_分類F As Integer = 9
    Public Const C_部門F As Integer = 11
    Public Const C_仕入先F As Integer = 13
    Public Const C_メーカーF As Integer = 15
    Public Const C_商品F As Integer = 17
    Public Const C_得意先F As Integer = 19
    Public Const C_担当者F As Integer = 21
    Public Const C_クラスF As Integer = 23
    Public Const C_委託F As Integer = 25
    Public Const C_レポートF As Integer = 27
    Public Const C_レジF As Integer = 29
    Public Const C_品番F As Integer = 31
    Public Const C_カラーF As Integer = 33
    Public Const C_サイズF As Integer = 35
    Public Const C_季節F As Integer = 37
    Public Const C_年月日F As Integer = 39
    Public Const C_年月日２F As Integer = 41
    Public Const C_年月日３F As Integer = 43
    Public Const C_年月日４F As Integer = 45
    Public Const C_店舗T As Integer = 2
    Public Const C_年月T As Integer = 4
    Public Const C_日付T As Integer = 6
    Public Const C_大分T As Integer = 8
    Public Const C_分類T As Integer = 10
    Public Const C_部門T As Integer = 12
    Public Const C_仕入先T As Integer = 14
    Public Const C_メーカーT As Integer = 16
    Public Const C_商品T As Integer = 18
    Public Const C_得意先T As Integer = 20
    Public Const C_担当者T As Integer = 22
    Public Const C_クラスT As Integer = 24
    Public Const C_委託T As Integer = 26
    Public Const C_レポートT As Integer = 28
    Public Const C_レジT As Integer = 30
    Public Const C_品番T As Integer = 32
    Public Const C_カラーT As Integer = 34
    Public Const C_サイズT As Integer = 36
    Public Const C_季節T As Integer = 38
    Public Const C_年月日T As Integer = 40
    Public Const C_年月日２T As Integer = 42
    Public Const C_年月日３T As Integer = 44
    Public Const C_年月日４T As Integer = 46

    ''' <summary>
    ''' Index values for gudtチェックボックス項目Data, whose bound of 2 gives elements 0 to 2.
    ''' </summary>
    Public Const C_チェック1 As Integer = 1
    Public Const C_チェック2 As Integer = 2

    Public Const C_ラジオ1 As Integer = 1
    Public Const C_ラジオ2 As Integer = 2
    Public Const C_ラジオ3 As Integer = 3

    '2012/01/27 ADD START--------------------------------------------------
    Public Const C_ヘッダー1 As Integer = 1
    Public Const C_ヘッダー2 As Integer = 2
    Public Const C_ヘッダー3 As Integer = 3
    Public Const C_ヘッダー4 As Integer = 4
    '2012/01/27 ADD END----------------------------------------------------

    '2013/03/21 追加
    Public Const C_基本 As Integer = 0
    Public Const C_バラ As Integer = 1
    '


    Public gTenpo_Item() As Tenpodata
    Public gTenpo_Max As Integer
    Public gintType As Integer
    Public gintKAKU_U_DnFlag As Integer                                         '2010/09/27　格上　適用区分下限
    Public gintKAKU_U_UpFlag As Integer                                         '2010/09/27　格上　適用区分上限
    Public gintKAKU_D_DnFlag As Integer                                         '2010/09/27　格下　適用区分下限
    Public gintKAKU_D_UpFlag As Integer                                         '2010/09/27　格下　適用区分上限

    Public gintIDKIN_Cut As Integer                                             '2011/07/28 端数処理区分

    Public gintSyohnTenpoLock As Integer                                        'No.3126 2018/4/13

    Public gstrName As String = "NNS_MATE"

    Public gstrVER As String = ""
    Public gstrPGMID As String = "H0544MT"

    ''' <summary>
    ''' Each helper is created once for the module and shared by every caller, so any state it keeps
    ''' between calls is visible program-wide.
    ''' </summary>
    Public gobjCommDB As New clsCommDB.mclsCommDB
    Public gobjSystm As New clsSYSTM.mclsSYSTM
    Public gobjSyohn As New clsSYOHN.mclsSYOHN
    Public gobjSname As New clsSNAME.mclsSNAME
    ''' <summary>
    ''' A single password dialog reused on every ShowDialog call. A modal form closed by the user is
    ''' hidden rather than disposed, so it can be shown again.
    ''' </summary>
    Public gobjPassWord As New cls共通.mFrmPassWord
    Public gobj日付管理 As New cls共通.mCls日付管理
    Public gobj4Out5In As New cls共通.mcls4Out5in
    Public gobjTax As New cls共通.mclsTAX

    ''' <summary>
    ''' The single shared Data record. Since Data is a value type, assigning Item to a local gives
    ''' an independent copy, and changes to that copy do not reach Item.
    ''' </summary>
    Public Item As Data

    ''' <summary>
    ''' Nothing until a transaction begun on mcnnMate is assigned here, so commit or rollback must
    ''' wait for that assignment.
    ''' </summary>
    Public mtrnOracle As Oracle.DataAccess.Client.OracleTransaction
    ''' <summary>
    ''' Created without a connection string, so ConnectionString must be set and Open called before
    ''' any command runs. All forms share this one session.
    ''' </summary>
    Public mcnnMate As New Oracle.DataAccess.Client.OracleConnection
    Public gdecTax As Decimal

    Public gFrmMs_Get As New frmMASTER_GET.mfrmMASTER_GET
    Public gFrmプリント範囲 As New Frmプリント範囲.mFrmプリント範囲

    Public gFrm特別集計 As New Frm特別集計.mFrm特別集計

    Public gobjIDOT As New clsIDOT.ClsIDOT
    Public gobjSITZ As New clsSITZ.ClsSITZ
    Public gobjSyohn配列 As New clsSYOHN配列.mclsSYOHN配列


    Public gintRbnFlag As Integer
    Public gstrPrinterNm As String


    ''' <summary>
    ''' Strong colours for the display, immediate-print, PDF and CSV keys. Each gcolB colour below
    ''' is the paler partner for the same action; for example, display pairs (40,255,40) with
    ''' (190,255,190).
    ''' </summary>
    Public gcolF表示 As Color = Color.FromArgb(40, 255, 40)
    Public gcolF即印字 As Color = Color.FromArgb(255, 130, 0)
    Public gcolFＰＤＦ As Color = Color.FromArgb(255, 0, 130)
    Public gcolFＣＳＶ As Color = Color.FromArgb(0, 130, 255)

    Public gcolB表示 As Color = Color.FromArgb(190, 255, 190)
    Public gcolB即印字 As Color = Color.FromArgb(255, 255, 190)
    Public gcolBＰＤＦ As Color = Color.FromArgb(255, 190, 255)
    Public gcolBＣＳＶ As Color = Color.FromArgb(190, 255, 255)

    ''' <summary>
    ''' Created empty at module start; whoever fills them adds the columns and rows, and every form
    ''' then sees the same instance.
    ''' </summary>
    Public gdtbMain As New DataTable
    Public gdtbSub As New DataTable
    Public gdtbKakuDoUp As New DataTable                                      '2010/08/02

    Public gblnAutoRun As Boolean = False

    Public mblnFromTo As Boolean
    Public mblnFrmChg_Cancel As Boolean

    Public gintInType As Integer

    Public gHandle As IntPtr
    Public gintDate As Integer = 0
    Public gHeaderTitle As String
    ''' <summary>
    ''' Created here on its own, as a separate object from the CntFP member whose events FrmHACYU_設定
    ''' handles.
    ''' </summary>
    Public gcntFP As New cntFkeyPanel.cntFkeyPanel
    ''' <summary>
    ''' One declaration line gives both names the DateTime type.
    ''' </summary>
    Public gdtmS_Date, gdtmE_Date As DateTime

    Public gdtbTenpo As New DataTable

    Public dtbKYAKU As New DataTable
    Public gdtbDbnri As New DataTable
    Public gdtbBunri As New DataTable
    Public gdtbBumon As New DataTable
    Public gdtbKYAKU As New DataTable
    Public gdtbMaker As New DataTable
    Public gdtbTanto As New DataTable
    Public gdtbSyohn As New DataTable
    Public gdtbKmf As New DataTable
    Public gdtbClass As New DataTable
    Public gintPrintType As Integer
    Public gblnItem As Boolean
    Public gblnFree As Boolean

    ''' <summary>
    ''' Bound 5 gives six elements, indices 0 to 5.
    ''' </summary>
    Public gudtCommandData(5) As Frmプリント範囲.mFrmプリント範囲.Command項目   'ﾌﾟﾘﾝﾄ範囲部 ヘッダー定義 2013/04/12
    '
    'プリント範囲指定画面用 * 2012/1/25
    Public Structure 帳票ヘッダー項目
        ''' <summary>
        ''' Thirty separate header name fields rather than an array, so code must name each field it
        ''' sets.
        ''' </summary>
        Public mstrHeaderNm1 As String
        Public mstrHeaderNm2 As String
        Public mstrHeaderNm3 As String
        Public mstrHeaderNm4 As String
        Public mstrHeaderNm5 As String
        Public mstrHeaderNm6 As String
        Public mstrHeaderNm7 As String
        Public mstrHeaderNm8 As String
        Public mstrHeaderNm9 As String
        Public mstrHeaderNm10 As String
        Public mstrHeaderNm11 As String
        Public mstrHeaderNm12 As String
        Public mstrHeaderNm13 As String
        Public mstrHeaderNm14 As String
        Public mstrHeaderNm15 As String
        Public mstrHeaderNm16 As String
        Public mstrHeaderNm17 As String
        Public mstrHeaderNm18 As String
        Public mstrHeaderNm19 As String
        Public mstrHeaderNm20 As String
        Public mstrHeaderNm21 As String
        Public mstrHeaderNm22 As String
        Public mstrHeaderNm23 As String
        Public mstrHeaderNm24 As String
        Public mstrHeaderNm25 As String
        Public mstrHeaderNm26 As String
        Public mstrHeaderNm27 As String
        Public mstrHeaderNm28 As String
        Public mstrHeaderNm29 As String
        Public mstrHeaderNm30 As String
    End Structure
    '
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目             'ヘッダー項目 2012/1/25
    '
    Public gudtチェックボックス項目Data(2) As Frmプリント範囲.mFrmプリント範囲.チェックボックス項目   'チェックボックス項目
    ''' <summary>
    ''' Bound 3 gives indices 0 to 3, so C_ラジオ1 to C_ラジオ3 each have their own element, just as
    ''' C_チェック1 and C_チェック2 do in the check box array above.
    ''' </summary>
    Public gudtラジオボックス項目Data(3) As Frmプリント範囲.mFrmプリント範囲.チェックボックス項目     'ラジオボックス項目

    ''' <summary>
    ''' Bound 30 gives 31 elements, so items 1 to 30 can be indexed directly.
    ''' </summary>
    Public gudt項目Data(30) As Frmプリント範囲.mFrmプリント範囲.項目                'その他の項目を格納する構造体

    ''' <summary>
    ''' A separate object from gobj日付管理, so the two names refer to different instances.
    ''' </summary>
    Public g日付管理 As New cls共通.mCls日付管理
End Module
