' A host program as the README shows it: creates the program's form, sets the unattended run and shows it.
' Called as: Tests.exe yyyyMMdd store_from store_to
Public Module Host
    Sub Main(ByVal args() As String)
        Dim frm As New H0544MT.mFrmH0544MT
        frm.PblnAutoRun = True
        frm.PintRunDate = CInt(args(0))
        frm.PintTenpo_S = CInt(args(1))
        frm.PintTenpo_E = CInt(args(2))
        frm.ShowDialog()
    End Sub
End Module
