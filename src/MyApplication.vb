''' <summary>
''' Starts the program and moves between its windows. Each form raises switchTo with the window
''' it wants next, which is made, shown as the main form, and the sender closed.
''' </summary>
Public Class MyApplication
    Public Enum MyForms
        form1
        form4
    End Enum

    Private Shared Context As New ApplicationContext()

    Public Shared Sub Main()
        ShowForm(MyForms.form1)
        Application.Run(Context)
    End Sub

    ''' <summary>
    ''' Makes the named form, hooks its switchTo and shows it as the main form.
    ''' </summary>
    Public Shared Function ShowForm(ByVal formName As MyForms) As Form
        Dim newForm As Form
        If formName = MyForms.form4 Then
            Dim registerForm As New form4
            AddHandler registerForm.switchTo, AddressOf SwitchTo
            newForm = registerForm
        Else
            Dim mainForm As New Form1
            AddHandler mainForm.switchTo, AddressOf SwitchTo
            newForm = mainForm
        End If
        Context.MainForm = newForm
        newForm.Show()
        Return newForm
    End Function

    Private Shared Sub SwitchTo(ByVal sender As Form, ByVal formName As MyForms)
        ShowForm(formName)
        sender.Close()
    End Sub
End Class
