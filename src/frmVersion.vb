''' <summary>
''' Version dialog: the close button dismisses the form and the link label opens a web page, each
''' handler showing any exception message in a box.
''' </summary>
Public Class frmVersion

    '閉じるボタンをクリックされたとき
    Private Sub btClose_Click(sender As Object, e As EventArgs) Handles btClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub


    '著者のホームページを開く
    Private Sub llbHomePage_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llbHomePage.LinkClicked
        Try
            ' If starting the page fails, the catch below shows the error instead of letting it
            ' escape the click handler.
            System.Diagnostics.Process.Start("http://www.sample-site.example/author")

        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try
    End Sub
End Class
