' Stand-in for the suite's collector Frm特別集計: a dialog that, once shown, gathers into
' gdtbOutDataTable and closes itself. Type 544 gathers the price-change reservations due.
Imports Oracle.DataAccess.Client

Namespace Frm特別集計

    Public Class mFrm特別集計
        Inherits Form

        Public gcnnMate As OracleConnection
        Public gobjCommDB As clsCommDB.mclsCommDB
        Public gintSyohnTenpoLock As Integer
        Public gintInBaraType As Integer
        Public gintInType As Integer
        Public gblnInFrmDisp As Boolean
        Public gintInTenpo_F As Integer
        Public gintInTenpo_T As Integer
        Public gintInDate_F As Integer
        Public gintInDate_T As Integer
        Public gintInBumon_F As Integer
        Public gintInBumon_T As Integer
        Public gdtbOutDataTable As New DataTable

        Public Sub New()
            Text = "集計中"
            ClientSize = New Size(240, 40)
            StartPosition = FormStartPosition.CenterScreen
        End Sub

        ''' <summary>Gathers each time the dialog is shown, then closes it.</summary>
        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Not Visible Then Return
            gdtbOutDataTable = New DataTable
            If gintInType = 544 Then
                gdtbOutDataTable = gcnnMate.Query(
                    "SELECT K.TENPO, K.JAN, K.SIIRE, K.URITAX, K.DKIN, K.DKINS, K.UKIN, K.UKINS FROM KHENKO K" &
                    " JOIN SYOHN S ON S.KAISYA = K.KAISYA AND S.TENPO = K.TENPO AND S.SYOHN = K.JAN" &
                    " WHERE K.KAISYA = @p0 AND K.DATE BETWEEN @p1 AND @p2 AND K.TENPO BETWEEN @p3 AND @p4 AND S.BUMON BETWEEN @p5 AND @p6" &
                    " ORDER BY K.TENPO, K.JAN",
                    CInt(gobjCommDB.Xml初期設定.Xml会社), gintInDate_F, gintInDate_T, gintInTenpo_F, gintInTenpo_T, gintInBumon_F, gintInBumon_T)
            End If
            DialogResult = DialogResult.OK
        End Sub
    End Class

End Namespace
