' Shows the program's About form: on load it works out a display title from the application info,
' and a click on Button1 closes the form.
Partial Public NotInheritable Class About_DataImporter

  Private Sub About_DataImporter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim AppInfoTitle As String

    'Get Info
    If My.Application.Info.Title <> "" Then
      AppInfoTitle = My.Application.Info.Title
    Else
      ' An empty Title falls back to the assembly name, with any extension stripped by
      ' GetFileNameWithoutExtension.
      AppInfoTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
    End If

  End Sub

  Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Me.Close()
  End Sub


  Private Sub TextBoxDescription_TextChanged(sender As Object, e As EventArgs)

  End Sub

  Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

  End Sub

  Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs)

  End Sub

  ''' <summary>
  ''' Button1 is bound through its Handles clause, so this is the wired close path.
  ''' </summary>
  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    Me.Close()
  End Sub

  Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

  End Sub
End Class
