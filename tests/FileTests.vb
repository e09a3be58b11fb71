Public Class FileTests
    Private Function OpenShiftJIS(bytes As Byte(), ByRef messages As List(Of String)) As String
        Dim path As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "sjis-open.txt")
        File.WriteAllBytes(path, bytes)
        Dim text As String = ""
        Dim fullPath As String = ""
        messages = Ui.Act(Sub()
                              Ui.Answer = Ui.TypePath(path)
                              My.Forms.Form1.btShiftJIS_Open.PerformClick()
                              text = My.Forms.Form1.tb1.Text
                              fullPath = My.Forms.Form1.lbFullPath.Text
                          End Sub)
        Assert.Equal(path, fullPath)
        Return text
    End Function

    <Fact>
    Public Sub ShiftJISOpenReadsGaiji()
        Dim messages As List(Of String) = Nothing
        Assert.Equal("A" & ChrW(&HE000), OpenShiftJIS({&H41, &HF0, &H40}, messages))
        Assert.Empty(messages)
    End Sub

    <Fact>
    Public Sub ShiftJISOpenWarnsOnTextOutsideShiftJISAndStillLoadsIt()
        Dim messages As List(Of String) = Nothing
        ' A character outside Shift_JIS that became "?" when the text was saved as Shift_JIS.
        Assert.Equal("A?", OpenShiftJIS({&H41, &H3F}, messages))
        Assert.Equal({"ファイルの文字コードが、Shift_JIS(ANSI)で保存されているか、" & vbCrLf & "確認してください。"}, messages)
    End Sub
End Class
