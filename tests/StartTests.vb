''' <summary>
''' Checks that starting the program shows no message box and sets the font label. It also checks
''' that the judge button finds codes in each of the three tables it looks them up in.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub StartLoadsTheTablesWithNoMessage()
        Dim label As String = ""
        Dim mj As String = ""
        Ui.Act(Sub()
                   label = My.Forms.Form1.lbFont.Text
                   ' The code is typed here so the first judge click, in its own Act, has input.
                   ' The later clicks show that a U+ prefix is accepted too.
                   My.Forms.Form1.tbUnicodeCode.Text = "845B"
               End Sub)
        ' Ui.Start takes StartMessages just after Form1 appears, so it holds only the boxes shown
        ' while the program started.
        Assert.Empty(Ui.StartMessages)
        Assert.Equal("[フォント名] IPAmj明朝 24", label)
        ' The three tables answer: the MJ table, the hentaigana table and the gaiji table.
        Assert.Equal({"845B : MJ022336"}, Ui.Act(Sub() My.Forms.Form1.btMJ999999Judge.PerformClick()))
        Assert.Equal({"1B002 : MJ090001"}, Ui.Act(Sub()
                                                      My.Forms.Form1.tbUnicodeCode.Text = "U+1B002"
                                                      My.Forms.Form1.btMJ999999Judge.PerformClick()
                                                  End Sub))
        Assert.Equal({"E000 : MJ026190"}, Ui.Act(Sub()
                                                     My.Forms.Form1.tbUnicodeCode.Text = "U+E000"
                                                     My.Forms.Form1.btMJ999999Judge.PerformClick()
                                                 End Sub))
    End Sub
End Class
