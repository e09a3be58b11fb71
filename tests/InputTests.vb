''' <summary>
''' Exercises Form1's code-entry buttons: inserting characters from Unicode codes, MJ numbers or a
''' reading, and the messages for judging a code's MJ number and for the code range. Insert is the
''' common driver. It types one entry into both input boxes so that any button can read it, presses
''' the button with the caret inside "[]", and returns only what landed between the brackets. Judge
''' builds on Insert and expects exactly one message.
''' </summary>
Public Class InputTests
    ''' <summary>Types the code, presses the button with the caret between "[" and "]", and returns what was inserted.</summary>
    Private Function Insert(code As String, button As String, Optional messages As List(Of String) = Nothing) As String
        Dim text As String = ""
        Dim shown As List(Of String) = Ui.Act(Sub()
                                                  With My.Forms.Form1
                                                      .tb1.Text = "[]"
                                                      ' The caret sits between the brackets, so the checks
                                                      ' below fail if a button replaces tb1 instead of
                                                      ' inserting at the caret.
                                                      .tb1.Select(1, 0)
                                                      .tbUnicodeCode.Text = code
                                                      .tbOnka.Text = code
                                                      CType(.Controls.Find(button, True)(0), Button).PerformClick()
                                                      text = .tb1.Text
                                                  End With
                                              End Sub)
        ' Without a list, the run must show no message. With one, the shown messages are handed
        ' back to the caller unchecked.
        If messages Is Nothing Then Assert.Empty(shown) Else messages.AddRange(shown)
        Assert.StartsWith("[", text)
        Assert.EndsWith("]", text)
        Return text.Substring(1, text.Length - 2)
    End Function

    Private Function Judge(code As String) As String
        Dim messages As New List(Of String)
        Insert(code, "btMJ999999Judge", messages)
        ' Assert.Single fails unless exactly one message was shown, and returns that message.
        Return Assert.Single(messages)
    End Function

    <Fact>
    Public Sub CodeInputInsertsCharactersAtCaret()
        Dim hentaigana As String = Char.ConvertFromUtf32(&H1B002) & Char.ConvertFromUtf32(&H1B003) & Char.ConvertFromUtf32(&H1B004) & Char.ConvertFromUtf32(&H1B005)
        For Each button As String In {"btUnicodeCharacter", "btMJMatchTest"}
            Assert.Equal(ChrW(&HE000), Insert("E000", button))
            ' A base code and a selector separated by a space become one IVS pair. An MJ number,
            ' with or without its MJ prefix, resolves through the table; here it gives the U+9089
            ' of MJ026190.
            Assert.Equal("葛" & Char.ConvertFromUtf32(&HE0100), Insert("U+845B E0100", button))
            Assert.Equal("邉", Insert("MJ026190", button))
            Assert.Equal("邉", Insert("026190", button))
            Assert.Equal(hentaigana, Insert("あ", button))
        Next
    End Sub

    <Fact>
    Public Sub CodeInputParseRules()
        For Each button As String In {"btUnicodeCharacter", "btMJMatchTest"}
            ' A five-digit code, with "U+", and a pair without it; upper or lower case.
            Assert.Equal(Char.ConvertFromUtf32(&H20BB7), Insert("u+20bb7", button))
            Assert.Equal("葛" & Char.ConvertFromUtf32(&HE0102), Insert("845B,E0102", button))
            ' An MJ number the table lacks gives the geta mark.
            Assert.Equal("〓", Insert("MJ999999", button))
            ' Bare hex counts only as the whole entry; an empty entry inserts nothing.
            Assert.Equal("", Insert("x3405", button))
            Assert.Equal("", Insert("", button))
        Next
    End Sub

    <Fact>
    Public Sub ReadingInsertsItsHentaigana()
        Assert.Equal(Char.ConvertFromUtf32(&H1B002) & Char.ConvertFromUtf32(&H1B003) & Char.ConvertFromUtf32(&H1B004) & Char.ConvertFromUtf32(&H1B005),
                     Insert("あ", "btOnkaInput"))
        Dim messages As New List(Of String)
        ' An empty reading inserts nothing and shows exactly one message.
        Assert.Equal("", Insert("", "btOnkaInput", messages))
        Assert.Single(messages)
    End Sub

    <Fact>
    Public Sub UnicodeToMJNumberMessage()
        ' 845B has several rows, and the judge reports MJ022336, the one with the UCS field. 9F8D
        ' is absent from the table and gives MJ999999.
        Assert.Equal("845B : MJ022336", Judge("845B"))
        Assert.Equal("9F8D : MJ999999", Judge("9F8D"))
    End Sub

    <Fact>
    Public Sub MJNumberCheckRanges()
        ' Control characters give MJ000000, 0041 and 303F give MJ111111, and 3042 and 30FF give
        ' MJ222222. A U+ prefix is dropped from the echoed code. E010 has no gaiji row, so nothing
        ' follows the colon. A non-hex entry gives Err, and A gives a message without the
        ' separator.
        Assert.Equal("000A : MJ000000", Judge("000A"))
        Assert.Equal("000D : MJ000000", Judge("U+000D"))
        Assert.Equal("0041 : MJ111111", Judge("0041"))
        Assert.Equal("303F : MJ111111", Judge("303F"))
        Assert.Equal("3042 : MJ222222", Judge("3042"))
        Assert.Equal("30FF : MJ222222", Judge("30FF"))
        Assert.Equal("E001 : MJ022335", Judge("E001"))
        Assert.Equal("E010 : ", Judge("E010"))
        Assert.Equal("1B001 : MJ090014", Judge("1B001"))
        Assert.Equal("1B11E : MJ090298", Judge("1B11E"))
        Assert.Equal("20BB7 : MJ032129", Judge("20BB7"))
        Assert.Equal("845B_E0102 : MJ022335", Judge("845B_E0102"))
        Assert.Equal("845B_E0101 : MJ999999", Judge("845B_E0101"))
        Assert.Equal("XYZ : Err", Judge("XYZ"))
        Assert.DoesNotContain(" : ", Judge("A"))
    End Sub

    <Fact>
    Public Sub CodeRangeNote()
        Dim messages As New List(Of String)
        Insert("", "bt10To16", messages)
        ' With an empty entry, bt10To16 reports the range F040 to F9FC, the same codes that take
        ' the table's MJ numbers in the Shift_JIS tests.
        Assert.Equal({"F040 : F9FC"}, messages)
    End Sub
End Class
