''' <summary>
''' Drives Form1's Unicode conversion buttons on sample text and checks four outputs at once: the
''' code list, the MJ-number text, the converted codes and the converted text. Convert is the shared
''' driver, which ShiftJISConversionTests also calls, and it fails any case whose run shows a
''' message. Each case runs under both settings of cbMJGaiji wherever the result should not depend
''' on it.
''' </summary>
Public Class ConversionTests
    ''' <summary>
    ''' Puts the text in tb1, sets cbMJGaiji, presses the button, and returns frmUnicodeGaiji's tb2,
    ''' tb3 and tb6 and Form1's tb5.
    ''' </summary>
    Friend Shared Function Convert(text As String, mjGaiji As Boolean, Optional button As String = "btUTF16") As String()
        Dim result As String() = Nothing
        ' result is set inside the action given to Ui.Act, so it stays Nothing if the action never
        ' runs.
        Assert.Empty(Ui.Act(Sub()
                                With My.Forms.Form1
                                    .tb1.Text = text
                                    .cbMJGaiji.Checked = mjGaiji
                                    ' Controls.Find with True also searches nested containers, and
                                    ' indexing (0) throws if no control has that name.
                                    CType(.Controls.Find(button, True)(0), Button).PerformClick()
                                    result = {My.Forms.frmUnicodeGaiji.tb2.Text, My.Forms.frmUnicodeGaiji.tb3.Text, My.Forms.frmUnicodeGaiji.tb6.Text, .tb5.Text}
                                End With
                            End Sub))
        Return result
    End Function

    <Fact>
    Public Sub GaijiConvertsToMJCharacterAndMissingCharacterShowsCross()
        ' E000 becomes MJ026190, whose table row holds U+9089, so the converted codes show 9089. 龍
        ' (9F8D) has no row, so it becomes ❌, coded 274C.
        Assert.Equal({"845B E000 9F8D 0041 ", "葛MJ026190❌A", "845B 9089 274C 0041 ", "葛邉❌A"},
                     Convert("葛" & ChrW(&HE000) & "龍A", False))
    End Sub

    <Fact>
    Public Sub GaijiRowWithoutMJCharacterStaysOnlyWithMJGaijiOn()
        Dim gaiji As String = ChrW(&HE004)
        ' With cbMJGaiji off, E004 becomes the geta mark through both UTF-16 buttons. Only the
        ' checkbox or btUTF16LEGaiji keeps it.
        Assert.Equal("〓", Convert(gaiji, False)(3))
        Assert.Equal("〓", Convert(gaiji, False, "btUTF16LE")(3))
        Assert.Equal(gaiji, Convert(gaiji, True)(3))
        Assert.Equal(gaiji, Convert(gaiji, False, "btUTF16LEGaiji")(3))
    End Sub

    <Fact>
    Public Sub ExtensionECharacterKeptAloneAndJoinedWithItsSelector()
        Dim extE As String = Char.ConvertFromUtf32(&H2C0FE)
        Dim selector As String = Char.ConvertFromUtf32(&HE0100)
        For Each mjGaiji As Boolean In {False, True}
            Assert.Equal({"0041 2C0FE ", "A" & extE, "0041 2C0FE ", "A" & extE}, Convert("A" & extE, mjGaiji))
            Assert.Equal({"2C0FE 0041 ", extE & "A", "2C0FE 0041 ", extE & "A"}, Convert(extE & "A", mjGaiji))
            Assert.Equal({"2C0FE_E0100 ", extE & selector, "2C0FE_E0100 ", extE & selector}, Convert(extE & selector, mjGaiji))
        Next
    End Sub

    <Fact>
    Public Sub SurrogatePairsIvsLineBreaksAndGaijiWithoutRow()
        Dim yoshi As String = Char.ConvertFromUtf32(&H20BB7)
        Dim kuzu As String = "葛" & Char.ConvertFromUtf32(&HE0102)
        ' U+20B9F is not in the table; U+E010 has no row in the gaiji table and adds nothing.
        Dim text As String = yoshi & kuzu & vbCrLf & Char.ConvertFromUtf32(&H20B9F) & ChrW(&HE010)
        For Each mjGaiji As Boolean In {False, True}
            Assert.Equal({"20BB7 845B_E0102 000D 000A 20B9F E010 ", yoshi & kuzu & vbCrLf & "❌", "20BB7 845B_E0102 000D 000A 274C ", yoshi & kuzu & vbCrLf & "❌"},
                         Convert(text, mjGaiji))
        Next
    End Sub
End Class
