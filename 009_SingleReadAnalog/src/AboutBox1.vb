''' <summary>
''' The about box that the Info button opens: the program's name and version, and OK.
''' </summary>
Public Class AboutBox1
  Inherits System.Windows.Forms.Form

  Private labelProduct As New System.Windows.Forms.Label()
  Private WithEvents btnOK As New System.Windows.Forms.Button()

  Public Sub New()
    Name = "AboutBox1"
    Text = "About " & My.Application.Info.Title
    FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    ClientSize = New System.Drawing.Size(320, 90)
    labelProduct.SetBounds(12, 12, 296, 40)
    labelProduct.Text = My.Application.Info.Title & Environment.NewLine & "Version " & My.Application.Info.Version.ToString()
    btnOK.SetBounds(233, 58, 75, 23)
    btnOK.Name = "btnOK"
    btnOK.Text = "OK"
    btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
    AcceptButton = btnOK
    Controls.Add(labelProduct)
    Controls.Add(btnOK)
  End Sub

End Class
