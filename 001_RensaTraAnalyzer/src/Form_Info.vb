''' <summary>
''' Shows a block of text, such as the help file or a file's numbers, in TextBox_Info. The user may
''' type there too. OK closes the form, shown modeless or as a dialog; a dialog returns DialogResult.OK.
''' </summary>
Public Class Form_Info

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Me.Close()
    End Sub

End Class
