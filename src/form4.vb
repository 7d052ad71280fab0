''' <summary>
''' Registration window: the name and key go to the key check. A refused key leaves the window
''' open; an accepted one is stored and the program goes back to form1.
''' </summary>
Public Class form4
    Public Event switchTo(ByVal sender As System.Windows.Forms.Form, ByVal formName As MyApplication.MyForms)

    Private Sub RegisterButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterButton.Click
        If KeyCheck.IsValidKey(NameBox.Text, KeyBox.Text) = False Then
            MsgBox("The registration key is not valid")
            Exit Sub
        End If
        Security.SaveReg(NameBox.Text, KeyBox.Text)
        RaiseEvent switchTo(Me, MyApplication.MyForms.form1)
    End Sub
End Class
