''' <summary>
''' About dialog where only the OK button has behaviour; the load and label click handlers have
''' empty bodies.
''' </summary>
Public Class Form_About

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    Private Sub Form_About_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button_Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Ok.Click
        ' Setting DialogResult closes a modally shown form and returns OK to the ShowDialog
        ' caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Exit Sub
    End Sub

    Private Sub Label_VersionNumber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label_VersionNumber.Click

    End Sub

    Private Sub Label_Version_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label_Version.Click

    End Sub
End Class
