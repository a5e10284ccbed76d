' Closes the form when its confirm button is clicked, by handling that button's Click event inside
' the partial dialog class.
Partial Friend NotInheritable Class AboutDialog

    Private Sub AboutDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

    Private Sub ConfirmButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfirmButton.Click
        Me.Close()
    End Sub

    Private Sub WebsiteLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebsiteLink.Click
    End Sub
End Class
