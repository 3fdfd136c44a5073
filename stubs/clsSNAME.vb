' Stand-in for the suite's other-names master class clsSNAME: reads SNAME by company, main and sub code.
Imports Oracle.DataAccess.Client

Namespace clsSNAME

    Public Class mclsSNAME
        Public Structure SNAME
            Dim mintKAISYA As Integer
            Dim mintMAIN As Integer
            Dim mlngSUB As Long
            Dim mdecVALUE1 As Decimal
            Dim mdecVALUE2 As Decimal
        End Structure

        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSNAME(0) As SNAME

        ''' <summary>Fills the values of mudtSNAME(0) for its keys; False when there is no such record.</summary>
        Public Function fncその他名_get() As Boolean
            With mudtSNAME(0)
                Dim dtb As DataTable = mcnnMate.Query("SELECT VALUE1, VALUE2 FROM SNAME WHERE KAISYA = @p0 AND MAIN = @p1 AND SUB = @p2",
                                                      .mintKAISYA, .mintMAIN, .mlngSUB)
                If dtb.Rows.Count = 0 Then Return False
                .mdecVALUE1 = CDec(dtb.Rows(0)("VALUE1"))
                .mdecVALUE2 = CDec(dtb.Rows(0)("VALUE2"))
            End With
            Return True
        End Function
    End Class

End Namespace
