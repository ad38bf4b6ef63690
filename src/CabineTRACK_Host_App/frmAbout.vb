Namespace CabineTRACK_Host_App
''' <summary>
''' Plain About box: the product name and version of the running assembly.
''' </summary>
Public Class frmAbout
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblProduct As Label
    Friend WithEvents btnOK As Button

    Public Sub New()
        lblProduct = New Label With {.AutoSize = True, .Location = New Point(12, 12),
            .Text = String.Format("{0}{1}Version {2}", My.Application.Info.ProductName, vbNewLine, My.Application.Info.Version)}
        ' Its DialogResult closes the modal dialog when it is clicked, so no Click handler is
        ' needed.
        btnOK = New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(12, 60)}
        Me.Controls.AddRange(New Control() {lblProduct, btnOK})
        ' Pressing Enter also presses OK.
        Me.AcceptButton = btnOK
        Me.ClientSize = New Size(260, 95)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "About " & My.Application.Info.ProductName
    End Sub

    Public Shared Sub ShowAboutBox()
        ' A form shown with ShowDialog is hidden, not disposed, when it closes, so Using releases
        ' it once the dialog returns.
        Using frm As New frmAbout()
            frm.ShowDialog()
        End Using
    End Sub
End Class
End Namespace
