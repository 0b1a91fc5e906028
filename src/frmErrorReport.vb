Public Class frmErrorReport

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

    Private Sub cmdOpenEmail_Click(sender As System.Object, e As System.EventArgs) Handles cmdOpenEmail.Click

        Me.Hide()

        Call subOpenEmail(txtReport.Text)

    End Sub

    Private Sub frmErrorReport_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        lblTitle.Text = "Database Exporter for SharePoint"

    End Sub

    Private Sub cmdViewReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdViewReport.Click
        ' At 225 the report group box, which starts at y 195, is cut off; 450 shows it. Any height
        ' other than 225 switches to 225.
        If Me.Height = 225 Then
            Me.Height = 450
        Else
            Me.Height = 225
        End If


    End Sub
End Class
