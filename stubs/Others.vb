' Stand-ins for the suite's classes that this program only creates or hands the connection to:
' frmMASTER_GET, clsIDOT, clsSITZ, NnsTextBox (the suite's text box) and cntFkeyPanel.
Namespace frmMASTER_GET
    Public Class mfrmMASTER_GET
        Public mcnnMate As Oracle.DataAccess.Client.OracleConnection
    End Class
End Namespace

Namespace clsIDOT
    Public Class ClsIDOT
    End Class
End Namespace

Namespace clsSITZ
    Public Class ClsSITZ
    End Class
End Namespace

Namespace NnsTextBox
    Public Class NnsTextBox
        Inherits TextBox
    End Class
End Namespace

Namespace cntFkeyPanel
    Public Class cntFkeyPanel
    End Class
End Namespace
