' Stand-in for the suite's system master class clsSYSTM: reads SYSTM by company.
Imports Oracle.DataAccess.Client

Namespace clsSYSTM

    Public Class mclsSYSTM
        Public Structure SYSTM
            Dim mintKAISYA As Integer
            Dim mintHASU As Integer
            Dim mintHAJIME As Integer
            Dim mintSIME As Integer
        End Structure

        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSYSTM(0) As SYSTM

        Public Sub subシステム_Clear_All()
            ReDim mudtSYSTM(0)
        End Sub

        ''' <summary>Fills mudtSYSTM(0) for its company; False when the company has no record.</summary>
        Public Function fncシステム_get() As Boolean
            Dim dtb As DataTable = mcnnMate.Query("SELECT HASU, HAJIME, SIME FROM SYSTM WHERE KAISYA = @p0", mudtSYSTM(0).mintKAISYA)
            If dtb.Rows.Count = 0 Then Return False
            With mudtSYSTM(0)
                .mintHASU = CInt(dtb.Rows(0)("HASU"))
                .mintHAJIME = CInt(dtb.Rows(0)("HAJIME"))
                .mintSIME = CInt(dtb.Rows(0)("SIME"))
            End With
            Return True
        End Function
    End Class

End Namespace
