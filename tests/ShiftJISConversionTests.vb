''' <summary>
''' Checks the Shift_JIS gaiji conversions across Form1 and frmShiftJISGaiji, with cbShiftJISGaiji
''' on and off: byte codes, MJ numbers, UCS codes and the final text. Press types the text, sets the
''' checkbox, clears four output boxes and presses the named buttons in order. This lets a two-step
''' path such as btShiftJISCode4 then btMatch be compared with a one-button path. Each case expects
''' no message, and the last case loads the correspondence tables and then checks results through
''' both Press and ConversionTests.Convert.
''' </summary>
Public Class ShiftJISConversionTests
    ''' <summary>Presses the buttons on tb1's text and returns frmShiftJISGaiji's tb2, tb3, tb4 and tb6 and Form1's tb5.</summary>
    Friend Shared Function Press(text As String, shiftJISGaiji As Boolean, ParamArray buttons As String()) As String()
        Dim result As String() = Nothing
        Assert.Empty(Ui.Act(Sub()
                                With My.Forms.Form1
                                    .tb1.Text = text
                                    .cbShiftJISGaiji.Checked = shiftJISGaiji
                                    ' Clearing first stops output from an earlier case passing for
                                    ' this one, and lets an empty box be asserted for a button
                                    ' that does not fill it.
                                    For Each name As String In {"tb2", "tb3", "tb4", "tb6"}
                                        My.Forms.frmShiftJISGaiji.Controls(name).Text = ""
                                    Next
                                    For Each button As String In buttons
                                        CType(.Controls.Find(button, True)(0), Button).PerformClick()
                                    Next
                                    With My.Forms.frmShiftJISGaiji
                                        result = { .tb2.Text, .tb3.Text, .tb4.Text, .tb6.Text, My.Forms.Form1.tb5.Text}
                                    End With
                                End With
                            End Sub))
        Return result
    End Function

    ''' <summary>
    ''' The text holds ASCII, a half-width kana, a JIS kanji and two gaiji. E000 has an MJ character
    ''' and E004 has none.
    ''' </summary>
    Private ReadOnly text As String = "Aｱ葛" & ChrW(&HE000) & ChrW(&HE004)

    <Fact>
    Public Sub ShiftJISGaijiConvertsToMJCharacters()
        ' Single-byte characters give two hex digits and the others four, with E000 and E004 read
        ' as F040 and F044. With the box off, E004 becomes the geta mark 3013, and the half-width
        ' kana becomes ❌ in tb5 although its code stays FF71.
        Assert.Equal({"41 B1 8A8B F040 F044 ", "Aｱ葛MJ026190MJ999999", "", "0041 FF71 845B 9089 3013 ", "A❌葛邉〓"},
                     Press(text, False, "btShiftJIS"))
        Assert.Equal("A❌葛邉〓", Press(text, False, "btASCIIHankakuKana")(4))
    End Sub

    <Fact>
    Public Sub ShiftJISGaijiWithoutMJCharacterStaysWithShiftJISGaijiOn()
        Assert.Equal({"41 B1 8A8B F040 F044 ", "Aｱ葛MJ026190" & ChrW(&HE004), "", "0041 FF71 845B 9089 E004 ", "A❌葛邉" & ChrW(&HE004)},
                     Press(text, True, "btShiftJIS"))
        Assert.Equal("A❌葛邉" & ChrW(&HE004), Press(text, False, "btASCIIHankakuKanaGaiji")(4))
    End Sub

    <Fact>
    Public Sub ShiftJISCodePairsToMJ()
        Dim gaiji As String = "葛" & ChrW(&HE000) & ChrW(&HE004)
        Dim expected As String() = {"8A8B F040 F044  ", "葛MJ026190MJ999999", "葛U+9089U+3013", "", "葛邉〓"}
        ' Here the code list ends with two spaces, tb4 receives the UCS codes, and tb6 stays
        ' empty.
        Assert.Equal(expected, Press(gaiji, False, "btShiftJISCode4", "btMatch"))
        Assert.Equal(expected, Press(gaiji, False, "btShiftJISGaiji2MJUCSChar"))
        ' A one-byte character (ASCII, half-width kana) is a code of its own, so the pairs after it
        ' stay aligned and a last odd byte is kept.
        Dim mixed As String = "A葛" & ChrW(&HE000) & "ｱB"
        Assert.Equal({"41 8A8B F040 B1 42  ", "A葛MJ026190ｱB", "A葛U+9089ｱB", "", "A葛邉ｱB"}, Press(mixed, False, "btShiftJISGaiji2MJUCSChar"))
        Assert.Equal("A葛MJ026190ｱB", Press(mixed, False, "btShiftJISCode4")(1))
        ' Only F040-F9FC take the table's MJ number; a code with no row adds nothing.
        Assert.Equal("葛", Press("葛" & ChrW(&HE010), False, "btShiftJISCode4")(1))
    End Sub

    <Fact>
    Public Sub LoadingTheCorrespondenceTableReplacesIt()
        Dim messages As List(Of String) = Ui.Act(Sub()
                                                     My.Forms.Form1.btCSVTXTRead.PerformClick()
                                                     My.Forms.Form1.btShiftJISGaijiDictionalyOpen.PerformClick()
                                                 End Sub)
        Assert.Equal({"Shift_JIS外字領域のデータを読み込みました。", "Shift_JIS外字領域のデータを読み込みました。"}, messages)
        ' Row 6 is only in the table just loaded: MJ025760 has only an IVS.
        Assert.Equal("辻" & Char.ConvertFromUtf32(&HE0102), ConversionTests.Convert(ChrW(&HE005), False)(3))
        ' The IVS pair is expected because that table row has an IVS but no UCS field.
        Assert.Equal("辻" & Char.ConvertFromUtf32(&HE0102), Press(ChrW(&HE005), False, "btShiftJISCode4", "btMatch")(4))
    End Sub
End Class
