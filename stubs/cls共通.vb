' Stand-in for the suite's common library cls共通: the password dialog, and the date, rounding and tax
' classes that this program only creates.
Namespace cls共通

    ''' <summary>A masked entry; Enter closes it with the number typed in mintPassWord.</summary>
    Public Class mFrmPassWord
        Inherits Form

        Public mintPassWord As Integer
        Private WithEvents txtPassWord As New TextBox With {.PasswordChar = "*"c, .Location = New Point(20, 20), .Width = 160}

        Public Sub New()
            Text = "パスワード"
            ClientSize = New Size(200, 60)
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(txtPassWord)
        End Sub

        Private Sub txtPassWord_KeyDown(sender As Object, e As KeyEventArgs) Handles txtPassWord.KeyDown
            If e.KeyCode = Keys.Enter Then
                mintPassWord = CInt(Val(txtPassWord.Text))
                txtPassWord.Clear()
                Close()
            End If
        End Sub
    End Class

    Public Class mCls日付管理
        Public mint週開始 As Integer
        Public mint期首 As Integer
        Public mint締日 As Integer
    End Class

    Public Class mcls4Out5in
    End Class

    Public Class mclsTAX
    End Class

End Namespace
