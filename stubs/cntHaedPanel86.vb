' Stand-in for the suite's header bar cntHeadPanel86: slot 0 the title, 1 the program id, 2 the version,
' 3 and 4 the store, 5 and 6 the terminal, 7 and 8 the operator, 11 the printer.
Namespace cntHaedPanel86

    Public Class cntHeadPanel86
        Inherits UserControl

        Public mcntHP_NAME(11) As String

        Private ReadOnly lblName(11) As Label

        Public Sub New()
            BackColor = Color.Navy
            ForeColor = Color.White
            For n As Integer = 0 To 11
                lblName(n) = New Label With {.AutoSize = True}
                Controls.Add(lblName(n))
            Next
            lblName(0).Location = New Point(200, 40)
            lblName(0).Font = New Font(Font.FontFamily, 16)
            For n As Integer = 1 To 11
                lblName(n).Location = New Point(4 + ((n - 1) Mod 6) * 130, 4 + ((n - 1) \ 6) * 18)
            Next
        End Sub

        Public Sub mcntHP_Init()
            ReDim mcntHP_NAME(11)
            mcntHP_Disp()
        End Sub

        Public Sub mcntHP_Disp()
            For n As Integer = 0 To 11
                lblName(n).Text = mcntHP_NAME(n)
            Next
        End Sub
    End Class

End Namespace
