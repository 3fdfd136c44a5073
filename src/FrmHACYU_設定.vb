' Builds a password-gated settings screen. When the form is first shown, it labels the header and
' enables keys F1, F3 and F12 on the function-key panel, then asks for a password. A wrong
' password closes the form. Key presses from F1 to F12 are passed to the panel, and the panel's
' cntFkey_Down event decides what each key does.
Option Explicit On

Public Class FrmHACYU_設定
    '/*== Fｷｰ定義（このフォームで使用するもの)                      ==*/
    Private Fkey(24) As Boolean                     'F1～F12
    ''' <summary>
    ''' Slot numbers used both to fill the panel arrays and to match the slot that cntFkey_Down
    ''' reports. They equal C_F終了, C_F中止 and C_F実行 in ModH0544MT_Main.
    ''' </summary>
    Const F終了 As Integer = 1
    Const F中止 As Integer = 3
    Const F実行 As Integer = 12


    ''' <summary>
    ''' Runs after the form is first displayed, so the password prompt at the end appears over a
    ''' fully labelled screen.
    ''' </summary>
    Private Sub FrmH0544MT_設定_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        '初期処理（ヘッダー情報）
        CntHP.mcntHP_Init()
        'ファンクションキー初期処理
        CntFP.mcntFP_Init()


        'ヘッダー制御
        CntHP.mcntHP_NAME(0) = "格上格下適用処理 設定"

        CntHP.mcntHP_Disp()

        ''Fキー情報
        CntFP.mcntFPintF_FUNC(0) = True

        'Fキー・名称（基本）
        CntFP.mcntFPintF_FUNC(F終了) = True
        CntFP.mcntFPstrL_NAME(F終了) = "F1"
        CntFP.mcntFPstrB_NAME(F終了) = "終了"
        CntFP.mcntFPcolBColor(F終了) = Color.LightCoral
        CntFP.mcntFPcolFColor(F終了) = Color.Black

        CntFP.mcntFPintF_FUNC(F中止) = True
        CntFP.mcntFPstrL_NAME(F中止) = "F3"
        CntFP.mcntFPstrB_NAME(F中止) = "中止"
        CntFP.mcntFPcolBColor(F中止) = Color.LightPink
        CntFP.mcntFPcolFColor(F中止) = Color.Red

        CntFP.mcntFPintF_FUNC(F実行) = True
        CntFP.mcntFPstrL_NAME(F実行) = "F12"
        CntFP.mcntFPstrB_NAME(F実行) = "実行"
        CntFP.mcntFPcolBColor(F実行) = Color.WhiteSmoke
        CntFP.mcntFPcolFColor(F実行) = Color.DarkGreen


        ' Copies the panel's enabled flags for slots 1 to 24 into Fkey after the three keys above
        ' are switched on, so Fkey matches this screen's setup. Index 0 is not copied.
        For Key_Inx As Integer = 1 To 24
            Fkey(Key_Inx) = CntFP.mcntFPintF_FUNC(Key_Inx)
        Next


        ' The panel is drawn only after every slot array above has been set.
        CntFP.cntsubFP_Disp(1)

        ' The password check comes last, so if it closes the form, all the setup above has already
        ' run.
        sub処理開始()

    End Sub


    Private Sub FrmH0544MT_設定_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F1 to F12 give slots 1 to 12. KeyPreview lets the form see these keys before any child
        ' control.
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1)
        End If

    End Sub

    ''' <summary>
    ''' Receives the slot number from the panel: 1 closes the form, while 3 and 12 are matched but
    ''' do nothing.
    ''' </summary>
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        Select Case e
            Case F終了
                Me.Close()
            Case F中止
                Exit Select
            Case F実行
        End Select
    End Sub


    Private Sub sub処理開始()
        ' gobjPassWord is a single dialog instance shared through ModH0544MT_Main. ShowDialog
        ' blocks until the dialog closes, and only then is mintPassWord read.
        gobjPassWord.ShowDialog()
        If gobjPassWord.mintPassWord <> gintIniSuperPassWord Then
            MsgBox("パスワードが違います。処理を終了します。")
            Me.Close()
        End If
    End Sub
End Class
