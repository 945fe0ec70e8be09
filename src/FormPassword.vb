''' <summary>
''' Asks for a password. Ok stores the trimmed text in PRV_RetPassword and clears PRV_Canceled;
''' Cancel sets PRV_Canceled and empties the password.
''' </summary>
Public Class FormPassword
    Public PRV_RetPassword As String
    Public PRV_Canceled As Boolean
    '
    Private Sub SetOkbutton()
        ' Whitespace-only input leaves Ok disabled, because only trimmed text longer than empty
        ' enables it.
        ButtonOk.Enabled = (PasswordTextBox.Text.Trim > "")
    End Sub
    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        PRV_Canceled = False
        ' Leading and trailing spaces are removed from the returned password.
        PRV_RetPassword = PasswordTextBox.Text.Trim
        Me.Close()
    End Sub
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        PRV_Canceled = True
        PRV_RetPassword = ""
        Me.Close()
    End Sub
    Private Sub FormPassword_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Only Ok clears this, so the close box counts as Cancel.
        PRV_Canceled = True
        PasswordTextBox.Text = ""
        SetOkbutton()
    End Sub


    Private Sub PasswordTextBox_TextChanged(sender As Object, e As EventArgs) Handles PasswordTextBox.TextChanged
        SetOkbutton()

    End Sub
End Class
