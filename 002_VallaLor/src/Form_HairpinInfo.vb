''' <summary>
''' Shows the details of the selected hairpin, SelHP, as its GetInfoText gives them.
''' </summary>
Public Class Form_HairpinInfo
    Public SelHP As RensaTraFile.Hairpin

    Public Sub UpdateHairpinInfo(ByVal sender As Object)
        If IsNothing(SelHP) Then TextBox_Info.Text = "" Else TextBox_Info.Text = SelHP.GetInfoText()
    End Sub
End Class
