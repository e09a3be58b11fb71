' Converts the text in tb1 into per-character Unicode code strings and MJ numbers, and shows the
' results on frmUnicodeGaiji and in tb5. The text is split into text elements, and
' TextElementToUCS turns each one into a hex code. MJNumberCheck then either gives a fixed
' sentinel MJ value for line breaks, codes 20 to 303F and the kana block, or looks the code up in
' arrayMJMap or arrayHentaigana. The button handlers pick the plain or gaiji conversion path from
' the blMJGaiji and blShiftJISGaiji flags, which the checkboxes keep in step. A hentaigana reading
' can also be expanded into its characters and inserted into tb1, and the nested classes each hold
' one row of a lookup table.
Partial Public Class Form1

    ''' <summary>
    ''' Gaiji-aware conversion: it merges an ideograph base with a following variation selector into
    ''' one "base_selector" code before lookup, so the pair gets a single MJ number. Any exception
    ''' ends the method with a message box, leaving the forms' fields as they stood at that point.
    ''' </summary>
    Private Sub UnicodeGaiji2MJGaiji(ByVal strS As String)
        Try
            Dim ee As System.Globalization.TextElementEnumerator = System.Globalization.StringInfo.GetTextElementEnumerator(strS)
            Dim intCount As Integer = 0
            ' The enumerator is walked twice, once to count elements for sizing the arrays and
            ' once to convert them, so it is reset before each pass.
            ee.Reset()
            While ee.MoveNext()
                intCount += 1
            End While

            ' Each array gets intCount + 1 slots, one more than there are elements.
            Dim strUnicodeWork(intCount) As String
            Dim strUCSWork(intCount) As String
            Dim strMJWork(intCount) As String
            Dim strUCS6Work(intCount) As String
            Dim strMojiWork(intCount) As String

            Dim strAllUnicode As String = ""
            Dim strAllMJ As String = ""

            ee.Reset()
            Dim i As Integer = 0
            While ee.MoveNext()
                Dim strTextElement As String = ee.GetTextElement()
                strUCSWork(i) = TextElementToUCS(strTextElement)
                i += 1
            End While

            Dim j As Integer = 0
            ' The upper bound is Length - 2, which equals intCount - 1, the last real element. The
            ' spare final slot stays Nothing, so the IsNot Nothing check below stops the last
            ' element from pairing with a missing neighbour.
            For i = 0 To strUCSWork.Length - 2
                If strUCSWork.Length > 1 Then
                    Dim strHead As String = strUCSWork(i).Substring(0, 2)
                    ' Only five-digit codes starting 2C, 2D or 2E are treated as possible
                    ' variation bases. A following five-digit code starting E01 falls in the
                    ' supplementary variation selector range, so "2E012" then "E0100" become
                    ' "2E012_E0100".
                    If (strHead = "2C" Or strHead = "2D" Or strHead = "2E") And strUCSWork(i).Length = 5 Then
                        If strUCSWork(i + 1) IsNot Nothing AndAlso (strUCSWork(i + 1).Substring(0, 3) = "E01" And strUCSWork(i + 1).Length = 5) Then
                            ' The underscore is what UCSToMJNumber tests to send a code to the IVS
                            ' search instead of the plain code search.
                            strUnicodeWork(j) = strUCSWork(i) & "_" & strUCSWork(i + 1)
                            ' Raising the loop variable skips the selector just merged. From here
                            ' j trails i, so only the first j entries of strUnicodeWork are filled.
                            i += 1
                        Else
                            strUnicodeWork(j) = strUCSWork(i)
                        End If
                    Else
                        strUnicodeWork(j) = strUCSWork(i)
                    End If
                Else
                    strUnicodeWork(j) = strUCSWork(i)
                End If

                j += 1
            Next

            Dim strMojiWork2 As String = ""

            ' Only the j merged codes are processed. Each yields a space-separated entry for tb2,
            ' an MJ number from MJNumberCheck and a character from UCSToString6, and all three
            ' stay aligned by index i.
            For i = 0 To j - 1

                strAllUnicode = strAllUnicode & strUnicodeWork(i) & " "

                strMJWork(i) = MJNumberCheck(strUnicodeWork(i))
                strAllMJ = strAllMJ & strMJWork(i) & " "

                strUCS6Work(i) = UCSToString6(strUnicodeWork(i))

                strMojiWork2 = strMojiWork2 & strUCS6Work(i)

            Next

            My.Forms.frmUnicodeGaiji.tb2.Text = strAllUnicode

            ' These bounds are the Basic Multilingual Plane private use area, the same range
            ' MJNumberCheck routes to UCS2MJNumber.
            Dim chStart As Integer = &HE000
            Dim chEnd As Integer = &HF8FF

            Dim strMojiWork3 As String = ""

            For i = 0 To j - 1

                ' Codes longer than four characters, meaning five-digit codes and merged pairs,
                ' never reach the hex parse below. This matters because "2E012_E0100" would make
                ' Convert.ToInt32 throw.
                If strUnicodeWork(i).Length > 4 Then
                    ' MJ999999 is MJNumberCheck's marker for a failed table lookup, so such
                    ' characters are shown as a cross mark instead of the character.
                    If strMJWork(i) = "MJ999999" Then
                        strMojiWork(i) = "❌"
                    Else
                        strMojiWork(i) = strUCS6Work(i)
                    End If
                Else
                    Dim ch As Integer = Convert.ToInt32(strUnicodeWork(i), 16)
                    ' A private use character without an MJ match is shown as itself. One with a
                    ' match is replaced by UCS2MJNumber's output.
                    If ch >= chStart And ch <= chEnd Then
                        If strMJWork(i) = "MJ999999" Then
                            strMojiWork(i) = UCSToString6(strUnicodeWork(i))
                        Else
                            strMojiWork(i) = UCS2MJNumber(strUnicodeWork(i))
                        End If
                    Else
                        If strMJWork(i) = "MJ999999" Then
                            strMojiWork(i) = "❌"
                        Else
                            strMojiWork(i) = strUCS6Work(i)
                        End If
                    End If
                End If
                strMojiWork3 = strMojiWork3 & strMojiWork(i)

            Next

            My.Forms.frmUnicodeGaiji.tb3.Text = strMojiWork3

            ' tb6 is computed from tb5.Text, so tb5 has to be assigned first.
            tb5.Text = MJMatchToUCSCharacter(strMojiWork3)
            My.Forms.frmUnicodeGaiji.tb6.Text = Character2UCS(tb5.Text)


        Catch ex As Exception
            MessageBox.Show(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Earlier variant without variation-selector merging. It also writes the MJ list to tbMJ,
    ''' shows each element's own text instead of rebuilding it from its code, and puts focus back on
    ''' tb1 at the end.
    ''' </summary>
    Private Sub UnicodeGaiji2MJGaijiOLD(ByVal strS As String)
        Try
            Dim ee As System.Globalization.TextElementEnumerator = System.Globalization.StringInfo.GetTextElementEnumerator(strS)
            Dim cnt As Integer = 0
            ee.Reset()
            While ee.MoveNext()
                cnt += 1
            End While

            Dim strUCS(cnt) As String
            Dim strMJ(cnt) As String
            Dim strUTN6(cnt) As String
            Dim strMoji(cnt) As String

            Dim stUnicodeAll As String = ""
            Dim stMJAll As String = ""

            ee.Reset()
            Dim i As Integer = 0
            While ee.MoveNext()
                Dim strTextElement As String = ee.GetTextElement()
                ' The original text element is kept so the output can reuse the input's characters
                ' unchanged, surrogate pairs included.
                strUTN6(i) = strTextElement

                Dim strUCS6 As String = TextElementToUCS(strTextElement)
                strUCS(i) = strUCS6
                stUnicodeAll = stUnicodeAll & strUCS(i) & " "

                strMJ(i) = MJNumberCheck(strUCS(i))
                stMJAll = stMJAll & strMJ(i) & " "

                i += 1
            End While

            My.Forms.frmUnicodeGaiji.tb2.Text = stUnicodeAll
            My.Forms.frmUnicodeGaiji.tbMJ.Text = stMJAll

            Dim chStart As Integer = &HE000
            Dim chEnd As Integer = &HF8FF

            Dim strMojiAll As String = ""

            ' Unlike the newer method, one element here always means one code, so cnt drives this
            ' loop directly.
            For i = 0 To cnt - 1

                If strUCS(i).Length > 4 Then
                    If strMJ(i) = "MJ999999" Then
                        strMoji(i) = "❌"
                    Else
                        strMoji(i) = strUTN6(i)
                    End If
                Else
                    Dim ch As Integer = Convert.ToInt32(strUCS(i), 16)
                    If ch >= chStart And ch <= chEnd Then
                        If strMJ(i) = "MJ999999" Then
                            strMoji(i) = UCSToString6(strUCS(i))
                        Else
                            strMoji(i) = UCS2MJNumber(strUCS(i))
                        End If
                    Else
                        If strMJ(i) = "MJ999999" Then
                            strMoji(i) = "❌"
                        Else
                            strMoji(i) = strUTN6(i)
                        End If
                    End If
                End If
                strMojiAll = strMojiAll & strMoji(i)

            Next

            My.Forms.frmUnicodeGaiji.tb3.Text = strMojiAll

            tb5.Text = MJMatchToUCSCharacter(strMojiAll)
            My.Forms.frmUnicodeGaiji.tb6.Text = Character2UCS(tb5.Text)

            tb1.Select()

        Catch ex As Exception
            MessageBox.Show(Err.Description)
        End Try
    End Sub


    Private Sub cbMJGaiji_CheckedChanged(sender As Object, e As System.EventArgs) Handles cbMJGaiji.CheckedChanged
        Try
            ' The flag is read by btUTF16_Click to choose between the plain and gaiji Unicode
            ' conversions.
            blMJGaiji = cbMJGaiji.Checked
        Catch ex As Exception
            MessageBox.Show(Err.Description)
        End Try
    End Sub

    Private Sub btUTF16_Click(sender As Object, e As System.EventArgs) Handles btUTF16.Click
        Try
            Dim strS As String = tb1.Text
            My.Forms.frmUnicodeGaiji.Show()
            ' The form is shown before converting, so its text boxes exist when the conversion
            ' writes to them.
            If blMJGaiji = False Then
                UnicodeGaiji2MJ(strS)
            Else
                UnicodeGaiji2MJGaiji(strS)
            End If
        Catch ex As Exception
            MessageBox.Show(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the ASCII and half-width kana conversion on tb1 first, then feeds tb5 into the Unicode
    ''' conversion. Both choices use blShiftJISGaiji, not blMJGaiji.
    ''' </summary>
    Private Sub btShiftJIS_Click(sender As Object, e As System.EventArgs) Handles btShiftJIS.Click
        Try
            Dim strS As String = tb1.Text
            My.Forms.frmShiftJISGaiji.Show()
            If blShiftJISGaiji = False Then
                ASCIIHankakuKana(strS)
            Else
                ASCIIHankakuKanaGaiji(strS)
            End If

            ' tb5 is read only after the first call returns, so the Unicode pass sees tb5 as it
            ' stands at that moment.
            Dim strU As String = tb5.Text
            If blShiftJISGaiji = False Then
                UnicodeGaiji2MJ(strU)
            Else
                UnicodeGaiji2MJGaiji(strU)
            End If

        Catch ex As Exception
            MessageBox.Show(Err.Description)
        End Try
    End Sub

    Private Sub cbShiftJISGaiji_CheckedChanged(sender As Object, e As System.EventArgs) Handles cbShiftJISGaiji.CheckedChanged
        Try
            blShiftJISGaiji = cbShiftJISGaiji.Checked
        Catch ex As Exception
            MessageBox.Show(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Hovering moves keyboard focus to the button, so Enter or Space triggers it without a click.
    ''' </summary>
    Private Sub btUTF16_MouseHover(sender As Object, e As EventArgs) Handles btUTF16.MouseHover
        Try
            btUTF16.Focus()
        Catch ex As Exception
            MessageBox.Show(Err.Description)
        End Try
    End Sub

    Private Sub btShiftJIS_MouseHover(sender As Object, e As EventArgs) Handles btShiftJIS.MouseHover
        Try
            btShiftJIS.Focus()
        Catch ex As Exception
            MessageBox.Show(Err.Description)
        End Try
    End Sub

    Private Sub btMJ999999Judge_Click(sender As Object, e As EventArgs) Handles btMJ999999Judge.Click
        Try
            ' The code is upper-cased before the prefix test, so "u+4e00" becomes "4E00". An entry
            ' shorter than two characters makes Substring throw, which lands in the message box.
            Dim strCode As String = tbUnicodeCode.Text
            strCode = strCode.ToUpper

            If strCode.Substring(0, 2) = "U+" Then
                strCode = strCode.Substring(2)
            End If
            Dim ret As String = MJNumberCheck(strCode)
            MessageBox.Show(strCode & " : " & ret)
        Catch ex As Exception
            MessageBox.Show(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a hex code, or a "base_selector" pair, to an MJ number or a sentinel. For example
    ''' "3042" parses to 3042 hex, falls in 3040 to 30FF and gives MJ222222. An empty input returns
    ''' "", and any exception returns "Err".
    ''' </summary>
    Private Function MJNumberCheck(ByVal strUCS As String) As String
        Try
            Dim strUnicodeToMJ As String = ""
            ' Only merged pairs are longer than five characters, and they skip the range tests. A
            ' five-digit code such as one starting 2A still goes through the hex parse.
            If strUCS.Length > 5 Then
                strUnicodeToMJ = UCSToMJNumber(strUCS)
                If strUnicodeToMJ = "" Then strUnicodeToMJ = "MJ999999"
                Return strUnicodeToMJ
            Else
                If Not strUCS = "" Then
                    Dim i As Integer = Convert.ToInt32(strUCS, 16)
                    ' LF and CR map to MJ000000. Other codes below 20 fail every range test and
                    ' fall through to the table lookup.
                    If i = &HA OrElse i = &HD Then
                        strUnicodeToMJ = "MJ000000"
                    Else
                        If i >= &H20 AndAlso i <= &H303F Then
                            strUnicodeToMJ = "MJ111111"
                        Else
                            If i >= &H3040 AndAlso i <= &H30FF Then
                                strUnicodeToMJ = "MJ222222"
                            Else
                                If i >= &HE000 AndAlso i <= &HF8FF Then
                                    strUnicodeToMJ = UCS2MJNumber(strUCS)
                                Else
                                    If i >= &H1B001 AndAlso i <= &H1B11F Then
                                        ' No empty-to-MJ999999 substitution happens here, so a
                                        ' hentaigana code missing from the table returns "".
                                        strUnicodeToMJ = HentaiKanaToMJNumber(strUCS)
                                    Else
                                        strUnicodeToMJ = UCSToMJNumber(strUCS)
                                        If strUnicodeToMJ = "" Then strUnicodeToMJ = "MJ999999"
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                Return strUnicodeToMJ
            End If
        Catch ex As Exception
            Return "Err"
        End Try
    End Function

    ''' <summary>
    ''' The underscore sends merged pairs to the IVS column; anything else goes to the plain code
    ''' column. A failure returns "".
    ''' </summary>
    Private Function UCSToMJNumber(ByVal strUCS As String) As String
        Try
            Dim rtn As String = ""
            If strUCS.IndexOf("_") < 0 Then
                rtn = strUnicodeToMJ6Search_UCS(strUCS)
            Else
                rtn = strUnicodeToMJ6Search_IVS(strUCS)
            End If

            Return rtn
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Function strUnicodeToMJ6Search_UCS(ByVal strUnicode As String) As String
        Try
            ' dicUCS holds "U+"-prefixed codes, so the prefix is added before comparing. If
            ' several rows match, the loop keeps the last one's MJ number, and no match leaves "".
            Dim tmp = From n In arrayMJMap Where n.dicUCS = "U+" & strUnicode Select n
            Dim rtn As String = ""
            For Each n In tmp
                rtn = n.dicMJ
            Next
            Return rtn
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Private Function strUnicodeToMJ6Search_IVS(ByVal strUnicode As String) As String
        Try
            ' dicIVS is compared against the bare "base_selector" string with no prefix, and the
            ' last matching row wins.
            Dim tmp = From n In arrayMJMap Where n.dicIVS = strUnicode Select n
            Dim rtn As String = ""
            For Each n In tmp
                rtn = n.dicMJ
            Next
            Return rtn
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Private Function HentaiKanaToMJNumber(ByVal strUnicode As String) As String
        Try
            ' The Like wildcards match any dicUnicode that contains "U+" plus the code, so a row
            ' holding several codes still matches. The last matching row supplies the MJ number.
            Dim tmp = From n In arrayHentaigana Where n.dicUnicode Like "*" & "U+" & strUnicode & "*" Select n
            Dim rtn As String = ""
            For Each n In tmp
                rtn = n.dicMJ
            Next
            Return rtn
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Joins the dicUnicode of every row whose reading contains strOnka, each followed by "/". Rows
    ''' "U+1B002" and "U+1B003" give "U+1B002/U+1B003/", and no match gives "".
    ''' </summary>
    Private Function HentaiganaOnkaToUCS(ByVal strOnka As String) As String
        Try
            Dim tmp = From n In arrayHentaigana Where n.dicOnka Like "*" & strOnka & "*" Select n
            Dim rtn As String = ""

            For Each n In tmp
                rtn = rtn & n.dicUnicode & "/"
            Next

            Return rtn
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Sub OnkaInput_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOnkaInput.Click
        Try
            ' Only the first character of the reading is used, and an empty box makes Substring
            ' throw into the Catch.
            Dim strOnka As String = tbOnka.Text.Substring(0, 1)
            Dim strUnicodeCodes() As String = HentaiganaOnkaToUCS(strOnka).Split("/")
            ' The trailing "/" leaves an empty final item after Split, so the loop stops one short
            ' of it. Substring(2) then strips the "U+" prefix.
            For i = 0 To strUnicodeCodes.Length - 2
                Dim strHiragana As String = UCSToString6(strUnicodeCodes(i).Substring(2))
                ' Each character replaces the selection at tb1's caret and the caret moves past
                ' it, so the characters land in table order.
                tb1.SelectedText = strHiragana
            Next
        Catch ex As Exception
            MessageBox.Show(Err.Description)
        End Try
    End Sub

    Private Sub btOnkaInput_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles btOnkaInput.MouseHover
        Try
            btOnkaInput.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub btUnicodeCharacter_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles btUnicodeCharacter.MouseHover
        Try
            btUnicodeCharacter.Focus()
        Catch ex As Exception
            MessageBox.Show(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' One row of the MJ table. In this file only dicMJ, dicUCS (a "U+"-prefixed code) and dicIVS
    ''' (a bare "base_selector" string) are read.
    ''' </summary>
    Private Class MJDataMap
        Public dicID As String
        Public dicUnicode As String
        Public dicMJ As String
        Public dicKoseki As String
        Public dicJuuki As String
        Public dicUCS As String
        Public dicIVS As String
        Public dicMapUCS As String
        Public dicMapPUP As String

        Public Sub New(ByVal id As String, ByVal unicode As String, ByVal mj As String, ByVal koseki As String, ByVal juuki As String, ByVal ucs As String, ByVal ivs As String, ByVal m_ucs As String, ByVal m_pup As String)
            dicID = id
            dicUnicode = unicode
            dicMJ = mj
            dicKoseki = koseki
            dicJuuki = juuki
            dicUCS = ucs
            dicIVS = ivs
            dicMapUCS = m_ucs
            dicMapPUP = m_pup
        End Sub
    End Class

    ''' <summary>
    ''' One hentaigana row. dicUnicode is matched by substring to find dicMJ, and dicOnka is matched
    ''' by substring against a reading.
    ''' </summary>
    Private Class Hentaigana
        Public dicID As String
        Public dicMJ As String
        Public dicCharName As String
        Public dicUnicode As String
        Public dicMoji As String
        Public dicMojiUnicode As String
        Public dicOnka As String
        Public dicKoseki As String
        Public dicGaku As String

        Public Sub New(ByVal id As String, ByVal mj As String, ByVal charname As String, ByVal unicode As String, ByVal moji As String, ByVal mojiunicode As String, ByVal onka As String, ByVal koseki As String, ByVal gaku As String)
            dicID = id
            dicMJ = mj
            dicCharName = charname
            dicUnicode = unicode
            dicMoji = moji
            dicMojiUnicode = mojiunicode
            dicOnka = onka
            dicKoseki = koseki
            dicGaku = gaku
        End Sub
    End Class

    ''' <summary>
    ''' One row with four string fields, which the constructor assigns in argument order.
    ''' </summary>
    Private Class Shift932Gaiji
        Public dicID As String
        Public dicS932 As String
        Public dicUnicode As String
        Public dicMJ As String

        Public Sub New(ByVal id As String, ByVal s932 As String, ByVal unicode As String, ByVal mj As String)
            dicID = id
            dicS932 = s932
            dicUnicode = unicode
            dicMJ = mj
        End Sub
    End Class
End Class
