' Stand-in for the suite's range form Frmプリント範囲: lays out the range boxes of the screen definition
' between the header bar and the function-key bar, and raises its events to the program.
Imports Oracle.DataAccess.Client

Namespace Frmプリント範囲

    Public Class mFrmプリント範囲
        Inherits Form

        Public Structure Command項目
            Dim mstrConnand As String
        End Structure

        Public Structure チェックボックス項目
            Dim mintFlag As Integer
            Dim mstrGbxNm As String
            Dim mintLocationX, mintLocationY, mintSizeWidth, mintSizeHeight As Integer
            Dim mblnchkNm1Flag, mblnchkNm2Flag, mblnchkNm3Flag, mblnchkNm4Flag, mblnchkNm5Flag, mblnchkNm6Flag, mblnchkNm7Flag, mblnchkNm8Flag As Boolean
            Dim mintchkNm1_X, mintchkNm2_X, mintchkNm3_X, mintchkNm4_X, mintchkNm5_X, mintchkNm6_X, mintchkNm7_X, mintchkNm8_X As Integer
            Dim mintchkNm1_Y, mintchkNm2_Y, mintchkNm3_Y, mintchkNm4_Y, mintchkNm5_Y, mintchkNm6_Y, mintchkNm7_Y, mintchkNm8_Y As Integer
            Dim mstrchkNm1, mstrchkNm2, mstrchkNm3, mstrchkNm4, mstrchkNm5, mstrchkNm6, mstrchkNm7, mstrchkNm8 As String
            Dim mblnchkNm1_Chk, mblnchkNm2_Chk, mblnchkNm3_Chk, mblnchkNm4_Chk, mblnchkNm5_Chk, mblnchkNm6_Chk, mblnchkNm7_Chk, mblnchkNm8_Chk As Boolean
        End Structure

        ''' <summary>One line of the screen definition: mintFlag 0 hidden, 1 input, 2 display only.</summary>
        Public Structure 項目
            Dim mstrName As String
            Dim mintFlag, mintKey, mintPosX, mintPosY, mintIndex, mintTabStop, mintHome, mintOrder, mintNoteFlag As Integer
            Dim mstrNoteContents As String
            Dim mintToTxtFlag As Integer
            Dim mstrInitFrom, mstrInitTo As String
            Dim mlngInitFrom, mlngInitTo As Long
            Dim mintNnsMaxByte, mintCopyFlag As Integer
            Dim mstrMemo1, mstrMemo2 As String
        End Structure

        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

        Public mstr画面定義_File As String
        Public gudtCommandData() As Command項目
        Public gudtチェックボックス項目Data() As チェックボックス項目
        Public gudtラジオボックス項目Data() As チェックボックス項目
        Public gudt項目Data() As 項目
        Public Fkey(24) As Boolean
        ''' <summary>While True, leaving a box raises no _Lost.</summary>
        Public mblnChk_Cancel As Boolean
        Public glngIni担当者 As Long
        Public mcnnMate As OracleConnection
        Public gobjCommDB As clsCommDB.mclsCommDB

        Public WithEvents CntHP As New cntHaedPanel86.cntHeadPanel86 With {.Location = New Point(0, 0), .Size = New Size(800, 80)}
        Public WithEvents CntFP As New cntFkeyPanel86.cntFkeyPanel86 With {.Location = New Point(0, 480), .Size = New Size(796, 99)}
        Public txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To, txt部門From, txt部門To, txtレポートFrom As NnsTextBox.NnsTextBox
        Public cbo日付From As New ComboBox With {.Visible = False}

        ''' <summary>The items of gudt項目Data that have boxes here, with their From and To boxes (レポート has no To box).</summary>
        Private ReadOnly mint項目() As Integer = {C_店舗, C_年月, C_日付, C_部門, C_レポート}
        Private ReadOnly mtxtFrom(4), mtxtTo(4) As NnsTextBox.NnsTextBox
        Private ReadOnly mlbl(4) As Label
        Private Const C_店舗 As Integer = 1, C_年月 As Integer = 2, C_日付 As Integer = 3, C_部門 As Integer = 6, C_レポート As Integer = 14

        Public Sub New()
            ClientSize = New Size(800, 573)
            KeyPreview = True
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(CntHP)
            Controls.Add(CntFP)
            Controls.Add(cbo日付From)
            For n As Integer = 0 To 4
                mlbl(n) = New Label With {.AutoSize = True, .Visible = False}
                mtxtFrom(n) = New NnsTextBox.NnsTextBox With {.Tag = mint項目(n) * 2 - 1, .Visible = False}
                mtxtTo(n) = New NnsTextBox.NnsTextBox With {.Tag = mint項目(n) * 2, .Visible = False}
                Controls.AddRange({mlbl(n), mtxtFrom(n), mtxtTo(n)})
                For Each txt As NnsTextBox.NnsTextBox In {mtxtFrom(n), mtxtTo(n)}
                    AddHandler txt.KeyDown, AddressOf txt_KeyDown
                    AddHandler txt.Enter, AddressOf txt_Enter
                    AddHandler txt.Leave, Sub(sender, e) If Not mblnChk_Cancel Then RaiseEvent Frmプリント範囲_Lost(CInt(CType(sender, Control).Tag))
                    AddHandler txt.TextChanged, Sub(sender, e) RaiseEvent Frmプリント範囲_Txtchg(CInt(CType(sender, Control).Tag))
                Next
            Next
            txt店舗From = mtxtFrom(0) : txt店舗To = mtxtTo(0)
            txt年月From = mtxtFrom(1) : txt年月To = mtxtTo(1)
            txt日付From = mtxtFrom(2) : txt日付To = mtxtTo(2)
            txt部門From = mtxtFrom(3) : txt部門To = mtxtTo(3)
            txtレポートFrom = mtxtFrom(4)
        End Sub

        ''' <summary>
        ''' Takes the title of item 0, and lays out each item shown (flag 1 or 2) at its position: a date
        ''' item (note flag 2) starts at today, the others at their initial values. Then takes the
        ''' operator and raises ShownGo.
        ''' </summary>
        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            Text = gudt項目Data(0).mstrMemo1.Trim
            For n As Integer = 0 To 4
                With gudt項目Data(mint項目(n))
                    Dim blnShow As Boolean = .mintFlag = 1 Or .mintFlag = 2
                    Dim intWidth As Integer = .mintNnsMaxByte * 9 + 8
                    mlbl(n).Text = .mstrName.Trim
                    mlbl(n).Location = New Point(.mintPosX - 120, .mintPosY + 3)
                    mlbl(n).Visible = blnShow
                    mtxtFrom(n).SetBounds(.mintPosX, .mintPosY, intWidth, 20)
                    mtxtTo(n).SetBounds(.mintPosX + intWidth + 30, .mintPosY, intWidth, 20)
                    mtxtFrom(n).Visible = blnShow
                    mtxtTo(n).Visible = blnShow And .mintToTxtFlag = 1 And mint項目(n) <> C_レポート
                    For Each txt As NnsTextBox.NnsTextBox In {mtxtFrom(n), mtxtTo(n)}
                        txt.TabIndex = .mintIndex
                        txt.MaxLength = .mintNnsMaxByte
                        txt.ReadOnly = .mintFlag = 2
                    Next
                    If .mintNoteFlag = 2 Then
                        mtxtFrom(n).Text = Format(Today, "yyyy/MM/dd")
                        mtxtTo(n).Text = mtxtFrom(n).Text
                    Else
                        mtxtFrom(n).Text = CStr(.mlngInitFrom)
                        mtxtTo(n).Text = CStr(.mlngInitTo)
                    End If
                End With
            Next
            glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
            RaiseEvent Frmプリント範囲_ShownGo()
        End Sub

        ''' <summary>F1 to F12 are slots 1 to 12, with Shift slots 13 to 24.</summary>
        Private Sub mFrmプリント範囲_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
            If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
                CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
                e.Handled = True
            End If
        End Sub

        ''' <summary>Slot 13 changes the operator here; any other slot set in Fkey goes to the program.</summary>
        Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
            If e = 13 Then
                Dim strIn As String = InputBox("担当者番号を入力してください。", "担当者", CStr(glngIni担当者))
                If IsNumeric(strIn) Then
                    glngIni担当者 = CLng(strIn)
                    CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                    CntHP.mcntHP_Disp()
                End If
            ElseIf Fkey(e) Then
                RaiseEvent Frmプリント範囲_Out(e)
            End If
        End Sub

        Private Sub txt_KeyDown(sender As Object, e As KeyEventArgs)
            If e.KeyCode = Keys.Enter Then
                RaiseEvent Frmプリント範囲_TxtIn(CInt(CType(sender, Control).Tag))
                SelectNextControl(CType(sender, Control), True, True, True, True)
                e.SuppressKeyPress = True
            End If
        End Sub

        Private Sub txt_Enter(sender As Object, e As EventArgs)
            CntFP.mcntFPstrMsg = gudt項目Data((CInt(CType(sender, Control).Tag) + 1) \ 2).mstrMemo1.Trim
            CntFP.cntsubFP_Disp(5)
        End Sub

        ''' <summary>Shows the Fkey slots on the key bar.</summary>
        Public Sub subFkey_Function()
            For n As Integer = 1 To 24
                CntFP.mcntFPintF_FUNC(n) = Fkey(n)
            Next
            CntFP.cntsubFP_Disp(1)
        End Sub

        ''' <summary>From the year and month in txt年月From, the first day of that month into txt日付From.</summary>
        Public Sub subSYyyyMm_To_SDate()
            Dim intYM As Integer = CInt(Replace(txt年月From.Text, "/", ""))
            txt日付From.Text = Format(DateSerial(intYM \ 100, intYM Mod 100, 1), "yyyy/MM/dd")
        End Sub

        ''' <summary>From the year and month in txt年月To, the last day of that month into txt日付To.</summary>
        Public Sub subEYyyyMm_To_EDate()
            Dim intYM As Integer = CInt(Replace(txt年月To.Text, "/", ""))
            txt日付To.Text = Format(DateSerial(intYM \ 100, intYM Mod 100 + 1, 0), "yyyy/MM/dd")
        End Sub
    End Class

End Namespace
