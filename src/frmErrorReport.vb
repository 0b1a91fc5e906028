Public Class frmErrorReport

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub cmdOpenEmail_Click(sender As System.Object, e As System.EventArgs) Handles cmdOpenEmail.Click

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()

        Call subOpenEmail(txtReport.Text)

    End Sub

    Private Sub frmErrorReport_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        lblTitle.Text = "Database Exporter for SharePoint"

    End Sub

    Private Sub cmdViewReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdViewReport.Click
        ' At 225 the report group box, which starts at y 195, is cut off; 450 shows it. The first
        ' height (the designer's, which Mono's frame makes other than 225) switches to 450.
        If Me.Height < 450 Then
            Me.Height = 450
        Else
            Me.Height = 225
        End If


    End Sub
End Class
