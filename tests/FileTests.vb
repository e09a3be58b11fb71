''' <summary>
''' Checks Form1's file commands against real files in the temp folder: opening Shift_JIS and UTF-16
''' text, a cancelled dialog, the five UTF-16LE save commands and converting tb5 to codes. Each UI
''' step runs inside Ui.Act, and the messages it returns are compared exactly. Ui.Answer is set
''' before each click, so the dialog that the click opens is answered with a typed path or a cancel.
''' Each case uses its own file name, written or deleted before use, so reruns see fresh content.
''' </summary>
Public Class FileTests
    ''' <summary>
    ''' Writes the bytes to one fixed temp file, opens it with btShiftJIS_Open and returns tb1's
    ''' text. messages receives what the open showed, and the full-path label must equal the written
    ''' path.
    ''' </summary>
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
        ' 0x41 is A, and the two-byte code F040 is read as private-use E000, the same pairing the
        ' Shift_JIS conversion tests use. No warning is expected.
        Assert.Equal("A" & ChrW(&HE000), OpenShiftJIS({&H41, &HF0, &H40}, messages))
        Assert.Empty(messages)
    End Sub

    <Fact>
    Public Sub ShiftJISOpenWarnsOnTextOutsideShiftJISAndStillLoadsIt()
        Dim messages As List(Of String) = Nothing
        ' A character outside Shift_JIS that became "?" when the text was saved as Shift_JIS.
        Assert.Equal("A?", OpenShiftJIS({&H41, &H3F}, messages))
        ' messages is replaced on each call, not added to, so the same single warning is expected
        ' again below.
        Assert.Equal({"ファイルの文字コードが、Shift_JIS(ANSI)で保存されているか、" & vbCrLf & "確認してください。"}, messages)
        ' Also as the last byte of an odd byte count.
        Assert.Equal("あ?", OpenShiftJIS({&H82, &HA0, &H3F}, messages))
        Assert.Equal({"ファイルの文字コードが、Shift_JIS(ANSI)で保存されているか、" & vbCrLf & "確認してください。"}, messages)
    End Sub

    <Fact>
    Public Sub UnicodeOpenAndPathOnlyDialog()
        Dim path As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "utf16-open.txt")
        ' Encoding.Unicode writes a UTF-16LE byte order mark before the text.
        File.WriteAllText(path, "葛" & ChrW(&HE000), System.Text.Encoding.Unicode)
        Dim seen As String() = Nothing
        Dim messages As List(Of String) = Ui.Act(Sub()
                                                     With My.Forms.Form1
                                                         .tb1.Text = ""
                                                         Ui.Answer = Ui.TypePath(path)
                                                         .tsmFileOpen_Unicode.PerformClick()
                                                         seen = { .tb1.Text, .lbFullPath.Text, .lbFileName.Text}
                                                         .tb1.Text = "kept"
                                                         Ui.Answer = Ui.TypePath(path)
                                                         ' btFileOpenDialog only records the path and file
                                                         ' name, so tb1 keeps "kept". Its message is the only
                                                         ' one the whole run shows; the Unicode open shows
                                                         ' none.
                                                         .btFileOpenDialog.PerformClick()
                                                         seen = {seen(0), seen(1), seen(2), .tb1.Text, .lbFullPath.Text, .lbFileName.Text}
                                                     End With
                                                 End Sub)
        Assert.Equal({"葛" & ChrW(&HE000), path, "utf16-open.txt", "kept", path, "utf16-open.txt"}, seen)
        Assert.Equal({"ファイルが選択されました。"}, messages)
    End Sub

    <Fact>
    Public Sub CancelledOpenReadsNothing()
        Dim seen As String() = Nothing
        Assert.Empty(Ui.Act(Sub()
                                With My.Forms.Form1
                                    .tb1.Text = "kept"
                                    ' The handler receives the dialog and presses its
                                    ' cancelButton. The open must then leave tb1 untouched and the
                                    ' path label empty.
                                    Ui.Answer = Sub(dialog) CType(Ui.Field(dialog, "cancelButton"), Button).PerformClick()
                                    .btShiftJIS_Open.PerformClick()
                                    seen = { .tb1.Text, .lbFullPath.Text}
                                End With
                            End Sub))
        Assert.Equal({"kept", ""}, seen)
    End Sub

    <Fact>
    Public Sub SavesWriteUtf16LEWithByteOrderMark()
        Dim saved As String = "ファイルを保存しました。"
        ' Each tuple holds the file suffix, the save command, the text expected in the file and
        ' the expected message. The message is Nothing where the command shows none: the menu
        ' items save silently, while the buttons report the save.
        Dim saves As New List(Of Tuple(Of String, Action, String, String)) From {
            Tuple.Create(Of String, Action, String, String)("tb1", Sub() My.Forms.Form1.tsmSave_UTF16LE.PerformClick(), "tb1 text", Nothing),
            Tuple.Create(Of String, Action, String, String)("tb5", Sub() My.Forms.Form1.tsmResultSave_UTF16LE.PerformClick(), "tb5 text", Nothing),
            Tuple.Create(Of String, Action, String, String)("tb5b", Sub() My.Forms.Form1.btUTF16_Save.PerformClick(), "tb5 text", saved),
            Tuple.Create(Of String, Action, String, String)("tb3", Sub() My.Forms.Form1.tsmCharacterMJNumberSave_UTF16LE.PerformClick(), "tb3 text", Nothing),
            Tuple.Create(Of String, Action, String, String)("tb3b", Sub() My.Forms.Form1.btCharacterMJNumberUTF16_Save.PerformClick(), "tb3 text", saved)}
        For Each save In saves
            Dim path As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "save-" & save.Item1 & ".txt")
            ' Deleting first means a stale file from an earlier run cannot pass the checks.
            ' File.Delete does not throw when the file is absent.
            File.Delete(path)
            Dim messages As List(Of String) = Ui.Act(Sub()
                                                         My.Forms.Form1.tb1.Text = "tb1 text" & ChrW(&HE000)
                                                         My.Forms.Form1.tb5.Text = "tb5 text" & ChrW(&HE000)
                                                         My.Forms.frmShiftJISGaiji.tb3.Text = "tb3 text" & ChrW(&HE000)
                                                         Ui.Answer = Ui.TypePath(path)
                                                         save.Item2.Invoke()
                                                     End Sub)
            Dim bytes As Byte() = File.ReadAllBytes(path)
            ' FF FE is the UTF-16LE byte order mark. The rest must decode to the box's text plus
            ' Environment.NewLine, so the save adds a line break and keeps E000 intact.
            Assert.Equal({CByte(&HFF), CByte(&HFE)}, bytes.Take(2))
            Assert.Equal(save.Item3 & ChrW(&HE000) & Environment.NewLine, System.Text.Encoding.Unicode.GetString(bytes, 2, bytes.Length - 2))
            ' The expected messages are an empty array when the tuple has Nothing, and otherwise
            ' exactly that one message.
            Assert.Equal(If(save.Item4 Is Nothing, {}, {save.Item4}), messages)
        Next
    End Sub

    <Fact>
    Public Sub ResultToUnicodeCodes()
        Dim codes As String = ""
        Assert.Empty(Ui.Act(Sub()
                                ' The input mixes an IVS pair, a supplementary character and
                                ' ASCII. The expected codes join the pair with an underscore,
                                ' write 20BB7 in five digits and end each code with a space.
                                My.Forms.Form1.tb5.Text = "葛" & Char.ConvertFromUtf32(&HE0102) & Char.ConvertFromUtf32(&H20BB7) & "A"
                                My.Forms.Form1.btCharacter2Unicode.PerformClick()
                                codes = My.Forms.frmShiftJISGaiji.tb6.Text
                            End Sub))
        Assert.Equal("845B_E0102 20BB7 0041 ", codes)
    End Sub
End Class
