Imports System.Reflection

Public Class WindowTests
    <Fact>
    Public Sub VersionInformationOpensAndCloses()
        Dim seen As Object() = Nothing
        Assert.Empty(Ui.Act(Sub()
                                My.Forms.Form1.tsmVersionInfornation.PerformClick()
                                Dim version As frmVersion = My.Forms.frmVersion
                                seen = {version.Visible, version.PictureBox1.Image IsNot Nothing}
                                version.btClose.PerformClick()
                                ' seen is rebuilt to keep the two values read while the window was
                                ' open, and adds whether btClose disposed it.
                                seen = {seen(0), seen(1), version.IsDisposed}
                            End Sub))
        Assert.Equal({True, True, True}, seen)
    End Sub

    <Fact>
    Public Sub HomePageLinkAsksTheSystemToOpenThePage()
        ' Mono here has no handler for web addresses, so the system's answer is its failure
        ' message, which the program shows.
        Dim messages As List(Of String) = Ui.Act(Sub()
                                                     My.Forms.Form1.tsmVersionInfornation.PerformClick()
                                                     Dim link As LinkLabel = My.Forms.frmVersion.llbHomePage
                                                     ' LinkLabel has no public click, so its protected
                                                     ' OnLinkClicked is called by reflection with the
                                                     ' first link, as a mouse click would raise
                                                     ' LinkClicked.
                                                     GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
                                                     My.Forms.frmVersion.btClose.PerformClick()
                                                 End Sub)
        Assert.Equal({"Cannot find the specified file"}, messages)
    End Sub

    <Fact>
    Public Sub FontDialogSetsTheTextBoxFonts()
        Dim seen As String() = Nothing
        Dim messages As List(Of String) = Ui.Act(Sub()
                                                     With My.Forms.Form1
                                                         ' Answer must be set before the click. The menu item
                                                         ' waits in the dialog, and the watcher timer on this
                                                         ' thread hands that dialog to ChooseSmallRedFont
                                                         ' once and then clears Answer.
                                                         Ui.Answer = AddressOf ChooseSmallRedFont
                                                         .tsmMeinTextBoxFont.PerformClick()
                                                         ' Read right after the first dialog: tb1's size and
                                                         ' colour, tb5's size and font name, and whether
                                                         ' lbFont now names tb1's font at size 12.
                                                         seen = { .tb1.Font.Size.ToString(), .tb1.ForeColor.Name, .tb5.Font.Size.ToString(), .tb5.Font.Name, .lbFont.Text = "[フォント名] " & .tb1.Font.Name & " 12"}
                                                         ' tb1 gets tb5's font and blue text, so the btFont
                                                         ' dialog's own effect on tb1 shows in the next
                                                         ' reading.
                                                         .tb1.Font = .tb5.Font
                                                         .tb1.ForeColor = Color.Blue
                                                         Ui.Answer = AddressOf ChooseSmallRedFont
                                                         .btFont.PerformClick()
                                                         seen = {seen(0), seen(1), seen(2), seen(3), seen(4), .tb1.Font.Size.ToString(), .tb1.ForeColor.Name}
                                                         ' Sets both boxes to size 24 and tb1 to blue again,
                                                         ' since every test drives the same running Form1.
                                                         .tb1.Font = New Font(.tb5.Font.FontFamily, 24)
                                                         .tb5.Font = .tb1.Font
                                                         .tb1.ForeColor = Color.Blue
                                                     End With
                                                 End Sub)
        Assert.Equal({"12", "Red", "12", New Font("IPAmj明朝", 12).Name, "True", "12", "Red"}, seen)
        ' One box in all is expected across the two dialogs.
        Assert.Equal({"フォントを変更しました。"}, messages)
    End Sub

    ''' <summary>Answers the font dialog as a user does: picks size 12 and red, then OK.</summary>
    Private Sub ChooseSmallRedFont(dialog As CommonDialog)
        Dim sizes As ListBox = CType(Ui.Field(dialog, "fontsizeListBox"), ListBox)
        sizes.SelectedIndex = sizes.Items.IndexOf("12")
        Dim colors As ComboBox = CType(Ui.Field(dialog, "colorComboBox"), ComboBox)
        For i As Integer = 0 To colors.Items.Count - 1
            ' The loop does not stop at a match, so the last colour whose text contains Red is the
            ' one selected.
            If colors.Items(i).ToString().Contains("Red") Then colors.SelectedIndex = i
        Next
        CType(Ui.Field(dialog, "okButton"), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub ExitEndsTheProgram()
        ' Ended waits up to ten seconds for the program's thread to finish. Once it has ended, any
        ' later Act starts the program again.
        Ui.Act(Sub() My.Forms.Form1.tsmExit.PerformClick())
        Assert.True(Ui.Ended())
    End Sub
End Class
