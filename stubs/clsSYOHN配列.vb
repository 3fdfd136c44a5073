' Stand-in for the suite's product array class clsSYOHN配列: writes row i of the parallel arrays into
' the product master, the send-product table and the last-purchase table, in the caller's transaction.
Imports Oracle.DataAccess.Client

Namespace clsSYOHN配列

    Public Class mclsSYOHN配列
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mtrnOracle As OracleTransaction
        Public gblnAutoRun As Boolean
        Public gintMax As Integer

        Public mintKAISYA() As Integer
        Public mintHENDATE() As Integer
        Public mintKOSDATE() As Integer
        Public mintKOSTIME() As Integer
        Public mintTNMTNO() As Integer
        Public mstrPGMID() As String
        Public mintTENPO() As Integer
        Public mlngCD() As Long
        Public mintURITAX() As Integer
        Public mintSIIRE() As Integer
        Public mintDATE() As Integer
        Public mdecDKIN() As Decimal
        Public mdecDKINS() As Decimal
        Public mdecUKIN() As Decimal
        Public mdecUKINS() As Decimal

        Public Function FncSyohn_UpDate配列_F0544MT() As Boolean
            Return fnc配列実行("UPDATE SYOHN SET URITAX = @p3, DKIN = @p4, DKINS = @p5, UKIN = @p6, UKINS = @p7, HENDATE = @p8," &
                               " KOSDATE = @p9, KOSTIME = @p10, TNMTNO = @p11, PGMID = @p12 WHERE KAISYA = @p0 AND TENPO = @p1 AND SYOHN = @p2",
                               Function(i) {mintKAISYA(i), mintTENPO(i), mlngCD(i), mintURITAX(i), mdecDKIN(i), mdecDKINS(i), mdecUKIN(i),
                                            mdecUKINS(i), mintHENDATE(i), mintKOSDATE(i), mintKOSTIME(i), mintTNMTNO(i), mstrPGMID(i)})
        End Function

        Public Function FncSSyohn_Delete配列() As Boolean
            Return fnc配列実行("DELETE FROM SSYOHN WHERE KAISYA = @p0 AND TENPO = @p1 AND SYOHN = @p2", AddressOf fncKeys)
        End Function

        Public Function FncSSyohn_InsertSelect配列() As Boolean
            Return fnc配列実行("INSERT INTO SSYOHN SELECT * FROM SYOHN WHERE KAISYA = @p0 AND TENPO = @p1 AND SYOHN = @p2", AddressOf fncKeys)
        End Function

        Public Function FncLastSiire_Delete配列() As Boolean
            Return fnc配列実行("DELETE FROM LSIIRE WHERE KAISYA = @p0 AND TENPO = @p1 AND SYOHN = @p2", AddressOf fncKeys)
        End Function

        Public Function FncLasrSiire_Insert配列() As Boolean
            Return fnc配列実行("INSERT INTO LSIIRE (KAISYA, TENPO, SYOHN, SIIRE, DATE, DKIN, DKINS, UKIN, UKINS, KOSDATE, KOSTIME, TNMTNO, PGMID)" &
                               " VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12)",
                               Function(i) {mintKAISYA(i), mintTENPO(i), mlngCD(i), mintSIIRE(i), mintDATE(i), mdecDKIN(i), mdecDKINS(i),
                                            mdecUKIN(i), mdecUKINS(i), mintKOSDATE(i), mintKOSTIME(i), mintTNMTNO(i), mstrPGMID(i)})
        End Function

        Private Function fncKeys(ByVal i As Integer) As Object()
            Return {mintKAISYA(i), mintTENPO(i), mlngCD(i)}
        End Function

        ''' <summary>
        ''' Runs the statement once for each row 0 to gintMax - 1. On a database error it rolls the
        ''' transaction back, shows the error unless unattended, and returns False.
        ''' </summary>
        Private Function fnc配列実行(ByVal strSQL As String, ByVal values As Func(Of Integer, Object())) As Boolean
            Try
                For i As Integer = 0 To gintMax - 1
                    mcnnMate.Execute(mtrnOracle, strSQL, values(i))
                Next
                Return True
            Catch ex As Exception
                mtrnOracle.Rollback()
                If gblnAutoRun = False Then
                    MsgBox(ex.Message)
                End If
                Return False
            End Try
        End Function
    End Class

End Namespace
