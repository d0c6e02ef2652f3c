''' <summary>
''' Shows a message in a fixed-size, always-on-top dialog whose read-only multiline text box scrolls
''' vertically, for text too long to read comfortably otherwise. ShowMessage builds the form, text
''' box and OK button on every call and blocks in ShowDialog until the dialog closes. It disposes
''' the form in Finally even if showing fails. OK is the accept button, so Enter returns
''' DialogResult.OK, while closing the window returns Cancel.
''' </summary>
Public Class CustomScrollableMessageBox
    Public Shared Function ShowMessage(ByVal message As String, ByVal caption As String) As System.Windows.Forms.DialogResult
        Dim f As New System.Windows.Forms.Form() With {
            .TopMost = True,
            .Text = caption,
            .Size = New System.Drawing.Size(450, 300),
            .FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog,
            .StartPosition = System.Windows.Forms.FormStartPosition.CenterParent,
            .MaximizeBox = False,
            .MinimizeBox = False
        }

        Dim t As New System.Windows.Forms.TextBox()
        t.Text = message
        t.Multiline = True
        t.ReadOnly = True
        t.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        t.Dock = System.Windows.Forms.DockStyle.Top
        t.Height = 200
        t.SelectionLength = 0

        Dim okButton As New System.Windows.Forms.Button()
        okButton.Text = "OK"
        okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        okButton.Location = New System.Drawing.Point(180, 220)
        okButton.Size = New System.Drawing.Size(80, 30)

        f.Controls.Add(t)
        f.Controls.Add(okButton)
        f.AcceptButton = okButton

        Try
            Return f.ShowDialog()
        Finally
            f.Dispose()
        End Try
    End Function
End Class
