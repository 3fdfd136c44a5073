' Stand-in for the suite's function-key bar cntFkeyPanel86: a message line, a progress bar and the keys
' F1 to F12 (slots 1 to 12) over Shift+F1 to Shift+F12 (slots 13 to 24).
Namespace cntFkeyPanel86

    Public Class cntFkeyPanel86
        Inherits UserControl

        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        ''' <summary>0 the maximum, 1 the value.</summary>
        Public mcntFPintPbar(1) As Integer
        Public mcntFPstrMsg As String

        Public Event cntFkey_Down(ByVal e As Integer)

        Private ReadOnly lblMsg As New Label With {.Location = New Point(2, 2), .Size = New Size(580, 18)}
        Private ReadOnly pbr As New ProgressBar With {.Location = New Point(590, 2), .Size = New Size(200, 18)}
        Private ReadOnly btnKey(24) As Button

        Public Sub New()
            Controls.Add(lblMsg)
            Controls.Add(pbr)
            For n As Integer = 1 To 24
                Dim intKey As Integer = n
                btnKey(n) = New Button With {.Location = New Point(2 + ((n - 1) Mod 12) * 66, 22 + ((n - 1) \ 12) * 38),
                                             .Size = New Size(64, 36), .TabStop = False}
                AddHandler btnKey(n).Click, Sub() cntFkey_Down_Chk(intKey)
                Controls.Add(btnKey(n))
            Next
            mcntFP_Init()
        End Sub

        Public Sub mcntFP_Init()
            ReDim mcntFPintF_FUNC(24), mcntFPstrL_NAME(24), mcntFPstrB_NAME(24), mcntFPcolBColor(24), mcntFPcolFColor(24), mcntFPintPbar(1)
            mcntFPstrMsg = ""
            cntsubFP_Disp(1)
            cntsubFP_Disp(5)
            cntsubFP_Disp(6)
        End Sub

        ''' <summary>1 draws the keys, 5 the message, 6 the progress bar.</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 1
                    For n As Integer = 1 To 24
                        With btnKey(n)
                            .Text = mcntFPstrL_NAME(n) & vbLf & mcntFPstrB_NAME(n)
                            .BackColor = mcntFPcolBColor(n)
                            .ForeColor = mcntFPcolFColor(n)
                            .Enabled = mcntFPintF_FUNC(n)
                        End With
                    Next
                Case 5
                    lblMsg.Text = mcntFPstrMsg
                Case 6
                    pbr.Maximum = mcntFPintPbar(0)
                    pbr.Value = mcntFPintPbar(1)
            End Select
        End Sub

        ''' <summary>Raises cntFkey_Down for a key that is enabled.</summary>
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            If mcntFPintF_FUNC(intKey) Then
                RaiseEvent cntFkey_Down(intKey)
            End If
        End Sub
    End Class

End Namespace
