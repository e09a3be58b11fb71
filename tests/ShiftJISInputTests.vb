''' <summary>
''' Drives the Shift JIS input on Form1. Each Insert clears tb1, types a code and clicks the insert
''' button. It then returns the text inserted and the message boxes shown meanwhile.
''' </summary>
Public Class ShiftJISInputTests
    Private Function Insert(code As String, ByRef messages As List(Of String)) As String
        Dim text As String = ""
        ' All steps run inside one Ui.Act, so messages holds only the boxes shown during this
        ' click.
        messages = Ui.Act(Sub()
                              With My.Forms.Form1
                                  .tb1.Text = ""
                                  .tbShiftJISCode.Text = code
                                  .btShiftJISCharacter.PerformClick()
                                  text = .tb1.Text
                              End With
                          End Sub)
        Return text
    End Function

    <Fact>
    Public Sub GaijiCodeInsertsItsPrivateUseCharacter()
        Dim messages As List(Of String) = Nothing
        Assert.Equal(ChrW(&HE000), Insert("F040", messages))
        Assert.Empty(messages)
    End Sub

    <Fact>
    Public Sub TwoDigitCodeInsertsOneByteCharacterAndNonHexInsertsNothing()
        Dim messages As List(Of String) = Nothing
        Assert.Equal("A", Insert("41", messages))
        ' The second call overwrites messages, so Assert.Single counts only the box shown for the
        ' non-hex code G0.
        Assert.Equal("", Insert("G0", messages))
        Assert.Single(messages)
    End Sub
End Class
