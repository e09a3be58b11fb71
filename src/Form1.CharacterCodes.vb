' Converts between character designations (MJ numbers, U+ hex code points, Shift_JIS codes,
' hentaigana by reading) and actual characters, and back from characters to hex code-point text.
' MJ numbers are looked up in arrayMJMap or arrayHentaigana and come back as hex strings.
' UCSToString6 then turns those into characters by building little-endian UTF-16 bytes in
' UnicodeByteData and decoding them. The reverse path splits text into text elements, reads their
' UTF-16 code units and merges surrogate pairs through SPToUnicode, joining the code points of one
' element with underscores. Results go into tb1 at the caret, into tb5, or into text boxes of
' frmShiftJISGaiji, and the remaining handlers open, save or restyle text.
Imports System.Text.RegularExpressions
Imports System.IO


Partial Public Class Form1

    ''' <summary>
    ''' Pulls every "MJ" plus six-digit token (any case) out of the argument, then rewrites
    ''' frmShiftJISGaiji.tb3's text twice: once with each token replaced by its "U+hex" label (into
    ''' tb4) and once with the decoded character (into tb5). The tokens come from the parameter but
    ''' the replacement runs on tb3, so the two only line up when the caller passes tb3's text.
    ''' </summary>
    Private Sub MJMatchToUCSMJCharacter(ByVal strCharacterMJNumber As String)
        Try
            '(1)MJ番号　抜き出し
            Dim r As New Regex("MJ[0-9]{6}", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' The collection is used only for its Count to size the array; the Match/NextMatch
            ' walk below visits the same hits in the same order, so i ends equal to m.Count. For
            ' "MJ000001 xMJ012345" both give two.
            Dim m As MatchCollection = r.Matches(strCharacterMJNumber)
            Dim mHit As Match = r.Match(strCharacterMJNumber)

            ' With no match m.Count - 1 is -1, which declares an empty array; the loop then never
            ' runs and tb4 and tb5 receive tb3's text unchanged.
            Dim strGetMJNumber(m.Count - 1) As String
            Dim i As Integer = 0

            Do While mHit.Success 'マッチごとの処理
                strGetMJNumber(i) = mHit.Value
                mHit = mHit.NextMatch()
                i += 1
            Loop

            ' Two working copies of the same source text: this one collects "U+hex" labels,
            ' tb5_Char collects decoded characters.
            Dim strReturnMJUCS As String = frmShiftJISGaiji.tb3.Text
            Dim tb5_Char As String = frmShiftJISGaiji.tb3.Text

            'MJ番号、上段ボックスの部分文字列置換
            For j As Integer = 0 To i - 1
                Dim strMJNumber As String = strGetMJNumber(j)
                Dim strCharacter As String = MJNumberToUCS(strMJNumber)
                ' MJNumberToUCS returns "U+" followed by hex, so Substring(2) leaves the bare hex
                ' for decoding; if it returned "" on a failed parse, Substring(2) throws and the
                ' message box below reports it.
                Dim str6 As String = UCSToString6(strCharacter.Substring(2))
                ' Replace swaps every occurrence, so a token that appears twice is fully replaced
                ' on its first pass and the later pass finds nothing more to change.
                strReturnMJUCS = strReturnMJUCS.Replace(strGetMJNumber(j), strCharacter)
                tb5_Char = tb5_Char.Replace(strGetMJNumber(j), str6)
            Next j
            frmShiftJISGaiji.tb4.Text = strReturnMJUCS
            tb5.Text = tb5_Char
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Parses the six digits after "MJ" and picks a lookup by range, always prefixing "U+".
    ''' Example: "MJ000123" gives 123, falls in 1 To 68101 and returns "U+" plus the hex from
    ''' MJ6ToUnicodeSearch. Numbers 90001 to 90299 use the hentaigana table, 999999 maps straight to
    ''' U+3013, and every other number (0, 68102 to 90000, above 90299) searches the MJ table again
    ''' but turns an empty result into "????". Inside 1 To 68101 an empty lookup yields just "U+".
    ''' Non-numeric digits make Convert.ToInt32 throw and the function returns "".
    ''' </summary>
    Private Function MJNumberToUCS(ByVal strMJNumber As String) As String
        Try
            Dim intNumber As Integer
            intNumber = Convert.ToInt32(strMJNumber.Substring(2))
            Dim strReturnText As String = ""
            Dim strUcs As String = ""
            Select Case intNumber
                Case 1 To 68101
                    strUcs = MJ6ToUnicodeSearch(strMJNumber)
                    strReturnText &= "U+" & strUcs
                Case 90001 To 90299
                    strUcs = HentaiganaMJToUnicodeSearch(strMJNumber)
                    strReturnText &= "U+" & strUcs
                Case 999999
                    strReturnText &= "U+3013"
                Case Else
                    strUcs = MJ6ToUnicodeSearch(strMJNumber)
                    If strUcs = "" Then
                        strUcs = "????"
                    End If
                    strReturnText &= "U+" & strUcs

            End Select
            Return strReturnText
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Filters arrayHentaigana on an exact dicMJ match; the loop keeps overwriting strResult, so
    ''' when several entries share the number the last one wins, and dicUnicode loses its first two
    ''' characters. No match leaves "".
    ''' </summary>
    Private Function HentaiganaMJToUnicodeSearch(ByVal strMJ As String) As String
        Try
            Dim qMJ = From mjMap In arrayHentaigana _
                Where mjMap.dicMJ = strMJ _
                Select mjMap

            Dim strResult As String = ""
            Dim qDic As Hentaigana
            If qMJ IsNot Nothing Then
                For Each qDic In qMJ
                    strResult = qDic.dicUnicode.Substring(2)
                Next
            End If
            Return strResult
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Same search over arrayMJMap, preferring dicUCS (first two characters dropped) and falling
    ''' back to dicIVS returned as stored; an entry with both empty resets the result to "". With
    ''' duplicate MJ numbers the last matching entry decides the result.
    ''' </summary>
    Private Function MJ6ToUnicodeSearch(ByVal strMJ As String) As String
        Try
            Dim qMJ = From mjMap In arrayMJMap _
                Where mjMap.dicMJ = strMJ _
                Select mjMap

            Dim strResult As String = ""
            Dim qDic As MJDataMap
            If qMJ IsNot Nothing Then
                For Each qDic In qMJ
                    'UCS→IVS
                    If qDic.dicUCS <> "" Then
                        strResult = qDic.dicUCS.Substring(2)
                    ElseIf qDic.dicIVS <> "" Then
                        strResult = qDic.dicIVS
                    Else
                        strResult = ""
                    End If
                Next
            End If
            Return strResult
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Turns underscore-joined hex, such as a base code point followed by a variation selector,
    ''' into one string by decoding each piece's UTF-16 LE bytes and concatenating them. An empty
    ''' input is replaced by the character for U+3013, so callers get that mark instead of an empty
    ''' string. Any exception yields "".
    ''' </summary>
    Private Function UCSToString6(ByVal teUCS As String) As String
        Try
            Dim setE As System.Text.Encoding = System.Text.Encoding.Unicode
            Dim strBuf As String = ""
            '　IVS対応
            Dim strList() As String = teUCS.Split("_"c)
            For i = 0 To strList.Length - 1
                Dim byu() As Byte = UnicodeByteData(strList(i))
                strBuf &= setE.GetString(byu)
            Next
            If teUCS = "" Then
                Dim byu() As Byte = UnicodeByteData("3013")
                strBuf = setE.GetString(byu)
            End If

            Return strBuf
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Builds little-endian UTF-16 bytes from a hex code point, choosing the form by digit count.
    ''' Four digits give one code unit: "3013" splits into 0x30 and 0x13 and is stored as {13, 30}.
    ''' Five or six digits give a surrogate pair. Any other length leaves the initial one-element
    ''' zero array, and non-hex text throws and returns an empty array.
    ''' </summary>
    Private Function UnicodeByteData(ByVal strUnicode As String) As Byte()
        Try
            Dim byteUnicodeData(0) As Byte
            Dim i As Integer = Convert.ToInt32(strUnicode, 16)
            Dim l As Integer = strUnicode.Length
            Select Case l
                Case 4
                    Dim u1 As Integer = Convert.ToInt32(strUnicode.Substring(0, 2), 16)
                    Dim u2 As Integer = Convert.ToInt32(strUnicode.Substring(2, 2), 16)
                    byteUnicodeData = New Byte() {Convert.ToByte(u2), Convert.ToByte(u1)}
                Case 5
                    '上位・下位サロゲート算出
                    Dim c1 As Integer = &H10000
                    Dim c2 As Integer = &H400
                    ' Worked example for "20B9F": i - 0x10000 = 0x10B9F (68511); dividing by 0x400
                    ' floors to 66 (0x42) for the high part and leaves 927 (0x39F) for the low
                    ' part.
                    Dim c3 As Integer = Convert.ToInt32(Math.Floor((i - c1) / c2))
                    Dim c4 As Integer = (i - c1) Mod c2

                    ' Continuing the example: 0xD800 + 0x42 = 0xD842 and 0xDC00 + 0x39F = 0xDF9F,
                    ' each split into high and low bytes here.
                    Dim us3 As Integer = (c3 + &HD800) \ 256
                    Dim us4 As Integer = (c3 + &HD800) Mod 256
                    Dim us5 As Integer = (c4 + &HDC00) \ 256
                    Dim us6 As Integer = (c4 + &HDC00) Mod 256

                    ' Each surrogate is written low byte first, giving {42, D8, 9F, DF}, the order
                    ' Encoding.Unicode expects.
                    byteUnicodeData = New Byte() {Convert.ToByte(us4), Convert.ToByte(us3), Convert.ToByte(us6), Convert.ToByte(us5)}

                Case 6
                    '上位・下位サロゲート算出
                    Dim c1 As Integer = &H10000
                    Dim c2 As Integer = &H400
                    Dim c3 As Integer = Convert.ToInt32(Math.Floor((i - c1) / c2))
                    Dim c4 As Integer = (i - c1) Mod c2

                    Dim us3 As Integer = (c3 + &HD800) \ 256
                    Dim us4 As Integer = (c3 + &HD800) Mod 256
                    Dim us5 As Integer = (c4 + &HDC00) \ 256
                    Dim us6 As Integer = (c4 + &HDC00) Mod 256

                    byteUnicodeData = New Byte() {Convert.ToByte(us4), Convert.ToByte(us3), Convert.ToByte(us6), Convert.ToByte(us5)}
            End Select
            Return byteUnicodeData
        Catch ex As Exception
            Return New Byte() {}
        End Try
    End Function

    ''' <summary>
    ''' Walks tb5's text by text elements, so a surrogate pair or a base with combining marks stays
    ''' one unit. Each element becomes its underscore-joined hex and is followed by a space, leaving
    ''' a trailing space. frmShiftJISGaiji is shown before its tb6 is filled.
    ''' </summary>
    Private Sub btCharacter2Unicode_Click(sender As Object, e As EventArgs) Handles btCharacter2Unicode.Click
        Try
            Dim strCharacter As String = tb5.Text
            Dim teEnumerator As System.Globalization.TextElementEnumerator =
                Globalization.StringInfo.GetTextElementEnumerator(strCharacter)
            teEnumerator.Reset()
            Dim strUcs As String = ""
            Dim strUnicodeText As String = ""
            While teEnumerator.MoveNext()
                Dim te As String = teEnumerator.GetTextElement()
                strUcs = TextElementToUCS(te)
                strUnicodeText &= strUcs & " "
            End While
            '上段テキストボックスに送る
            frmShiftJISGaiji.Show()
            frmShiftJISGaiji.tb6.Text = strUnicodeText

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the hex of each text element separated by spaces, first merging a five-digit code
    ''' point from U+2C000 to U+2EFFF with an immediately following five-digit U+E01xx element into
    ''' "base_selector".
    ''' </summary>
    Private Function Character2UCS(ByVal strS As String) As String
        Try
            Dim teEnumerator As System.Globalization.TextElementEnumerator =
                Globalization.StringInfo.GetTextElementEnumerator(strS)
            teEnumerator.Reset()
            Dim countUcs As Integer = 0
            While teEnumerator.MoveNext()
                countUcs += 1
            End While

            ' Counting first sizes the arrays; a VB bound of countUcs gives countUcs + 1 slots, so
            ' the last slot always stays Nothing.
            Dim arrayUcs0(countUcs) As String
            Dim arrayUcs1(countUcs) As String
            Dim strUnicodeText As String = ""
            Dim i As Integer = 0

            teEnumerator.Reset()
            While teEnumerator.MoveNext()
                Dim te As String = teEnumerator.GetTextElement()
                arrayUcs1(i) = TextElementToUCS(te)
                i += 1
            End While
            'サロゲート位置の確認処理
            Dim a0 As Integer = 0

            ' The upper bound Length - 2 equals countUcs - 1, so exactly the filled slots are
            ' visited. An empty string gives bound -1 and returns "".
            For i0 As Integer = 0 To arrayUcs1.Length - 2
                If arrayUcs1.Length > 1 Then
                    Dim pos As String = arrayUcs1(i0).Substring(0, 2)
                    If (pos = "2C" Or pos = "2D" Or pos = "2E") And (arrayUcs1(i0).Length = 5) Then
                        ' The Nothing check guards the extra slot; raising i0 inside the For loop
                        ' skips the selector element just merged. Example: "2C123" then "E0101"
                        ' becomes "2C123_E0101".
                        If arrayUcs1(i0 + 1) IsNot Nothing AndAlso (arrayUcs1(i0 + 1).Substring(0, 3) = "E01" And arrayUcs1(i0 + 1).Length = 5) Then
                            arrayUcs0(a0) = arrayUcs1(i0) & "_" & arrayUcs1(i0 + 1)
                            i0 += 1
                        Else
                            arrayUcs0(a0) = arrayUcs1(i0)
                        End If
                    Else
                        arrayUcs0(a0) = arrayUcs1(i0)
                    End If
                Else
                    arrayUcs0(a0) = arrayUcs1(i0)
                End If
                strUnicodeText &= arrayUcs0(a0) & " "
                a0 += 1
            Next

            Return strUnicodeText
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Same conversion as the button handler, but without showing the form. It moves tb6's caret to
    ''' the end and hands focus back to tb1 so typing can continue there.
    ''' </summary>
    Private Sub Character2Unicode()
        Try
            Dim strCharacter As String = tb5.Text
            Dim teEnumerator As System.Globalization.TextElementEnumerator = Globalization.StringInfo.GetTextElementEnumerator(strCharacter)
            teEnumerator.Reset()
            Dim strUcs As String = ""
            Dim strUnicodeText As String = ""
            While teEnumerator.MoveNext()
                Dim te As String = teEnumerator.GetTextElement()
                strUcs = TextElementToUCS(te)
                strUnicodeText &= strUcs & " "
            End While
            '上段テキストボックスに送る
            frmShiftJISGaiji.tb6.Text = strUnicodeText
            frmShiftJISGaiji.tb6.Select(frmShiftJISGaiji.tb6.Text.Length, 0)
            tb1.Select()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Converts one text element to uppercase hex code points joined by "_". Each UTF-16 code unit
    ''' is read from its two little-endian bytes and written high byte first, so "あ" (bytes 42 30)
    ''' gives "3042".
    ''' </summary>
    Private Function TextElementToUCS(ByVal te As String) As String
        Try
            Dim byteArray() As Byte = System.Text.Encoding.Unicode.GetBytes(te)
            Dim teUCS1 As String = ""
            Dim teUCS2 As String = ""
            ' Sized to the byte count plus one, more than the number of code units, so unused
            ' slots stay Nothing and end the scan below.
            Dim arrUCS0(byteArray.Length) As String
            Dim a0 As Integer = 0

            For i0 As Integer = 0 To byteArray.Length - 2 Step 2 'IVS対応
                teUCS1 = "00" & Convert.ToString(byteArray(i0), 16).ToUpper
                teUCS2 = "00" & Convert.ToString(byteArray(i0 + 1), 16).ToUpper
                ' Keeping the last two characters of "00" plus the hex zero-pads single-digit
                ' bytes: 5 becomes "005" and then "05".
                teUCS1 = teUCS1.Substring(teUCS1.Length - 2, 2)
                teUCS2 = teUCS2.Substring(teUCS2.Length - 2, 2)
                arrUCS0(a0) = teUCS2 & teUCS1
                a0 += 1
            Next
            'サロゲート位置の確認処理
            Dim tUCS As String = ""
            Dim returnUCS As String = ""
            Dim a0_0 As Integer = 0
            ' In VB a Nothing string compares equal to "", so the loop stops at the first unfilled
            ' slot; an empty element leaves every slot Nothing and returns "".
            While arrUCS0(a0_0) <> ""
                Dim v0 As Integer = Convert.ToInt32(arrUCS0(a0_0), 16)
                ' A unit from D800 to DBFF is a high surrogate; it is combined with the next unit
                ' and the index moves past both. Example: "D842","DF9F" gives "20B9F".
                If v0 > &HD7FF And v0 < &HDC00 Then
                    tUCS = SPToUnicode(arrUCS0(a0_0), arrUCS0(a0_0 + 1))
                    returnUCS &= tUCS & " "
                    a0_0 += 1
                Else
                    tUCS = arrUCS0(a0_0)
                    returnUCS &= tUCS & " "
                End If
                a0_0 += 1
            End While
            ' The space-separated list becomes underscore-separated, so an element holding several
            ' code points reads like "2C123_E0101", the form UCSToString6 splits.
            Return returnUCS.Trim.Replace(" ", "_")
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Applies 0x10000 + (high - 0xD800) * 0x400 + (low - 0xDC00). For D842/DF9F: 0x42 * 0x400 =
    ''' 0x10800, plus 0x39F = 0x10B9F, plus 0x10000 = 0x20B9F. The hex is uppercase and not
    ''' zero-padded.
    ''' </summary>
    Private Function SPToUnicode(ByVal HS As String, ByVal LS As String) As String
        Try
            Dim hs0 As Integer = Convert.ToInt32(HS, 16)
            Dim ls0 As Integer = Convert.ToInt32(LS, 16)
            Dim c1 As Integer = &H10000
            Dim c2 As Integer = &H400
            Dim ucs As Integer = c1 + (hs0 - &HD800) * c2 + (ls0 - &HDC00)
            Return Convert.ToString(ucs, 16).ToUpper
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Sub btFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFont.Click
        Try

            ' The dialog starts from tb1's current font and color, and both are applied only when
            ' the user confirms with OK.
            Using dlg As New FontDialog()
                'dialogボックスを表示する
                dlg.ShowColor = True
                dlg.Font = tb1.Font
                dlg.Color = tb1.ForeColor
                dlg.FontMustExist = True
                If dlg.ShowDialog() = DialogResult.OK Then
                    tb1.Font = dlg.Font
                    tb1.ForeColor = dlg.Color
                    MessageBox.Show("フォントを変更しました。")
                End If
            End Using

        Catch ex As Exception
            MessageBox.Show(Err.Description)
        End Try
    End Sub

    Private Sub btFileOpenDialog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFileOpenDialog.Click

        Try
            ' Labels are cleared before the dialog so a cancelled choice leaves them empty; this
            ' handler records the path only and reads nothing.
            Me.lbFullPath.Text = String.Empty
            Me.lbFileName.Text = String.Empty
            Using dlg As New System.Windows.Forms.OpenFileDialog()
                dlg.Title = "ダイアログボックスのサンプル"
                dlg.CheckFileExists = True
                dlg.Filter = "テキストファイル|*.txt;*.csv|すべてのファイル|*.*"
                If dlg.ShowDialog() = DialogResult.OK Then
                    Me.lbFullPath.Text = dlg.FileName
                    Me.lbFileName.Text = dlg.SafeFileName
                    MessageBox.Show("ファイルが選択されました。")
                End If
            End Using

        Catch ex As Exception
            MessageBox.Show(Err.Description)
        End Try
    End Sub

    Private Sub btShiftJIS_Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btShiftJIS_Open.Click
        Try
            Me.lbFullPath.Text = String.Empty
            Me.lbFileName.Text = String.Empty
            Dim OpenFilePath As String = String.Empty
            Using dlg As New System.Windows.Forms.OpenFileDialog()
                dlg.Title = "ファイルを開く"
                dlg.CheckFileExists = True
                dlg.Filter = "テキストファイル|*.txt"
                If dlg.ShowDialog() = DialogResult.OK Then
                    OpenFilePath = dlg.FileName
                    Me.lbFullPath.Text = dlg.FileName
                    Me.lbFileName.Text = dlg.SafeFileName
                End If
            End Using
            If OpenFilePath <> "" Then
                ' Code page 932 is the Shift_JIS code page; the text is read with it and loaded
                ' into tb1 even when ShiftJIS_Check returns True, in which case the user only sees
                ' a warning.
                Dim setE As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
                Dim strCharacter As String = IO.File.ReadAllText(OpenFilePath, setE)
                If ShiftJIS_Check(strCharacter) Then
                    MessageBox.Show("ファイルの文字コードが、Shift_JIS(ANSI)で保存されているか、" & vbCrLf & _
                                    "確認してください。", "ファイルを開く")
                End If
                tb1.Text = strCharacter
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub btUTF16_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btUTF16_Save.Click
        ' tb5's text is captured before the dialog opens, so that snapshot is what gets written.
        Dim SaveFilePath As String = String.Empty
        Dim strText As String = tb5.Text
        Try
            Using dlg As New SaveFileDialog()
                dlg.Title = "名前を付けて保存 (UTF-16 LE)"
                dlg.Filter = "テキストファイル|*.txt"
                If dlg.ShowDialog() = DialogResult.OK Then
                    SaveFilePath = dlg.FileName
                    Dim setE As System.Text.Encoding = System.Text.Encoding.Unicode
                    'UTF-16 LEで書き込む
                    Using writer As New System.IO.StreamWriter(SaveFilePath, False, setE)
                        writer.WriteLine(strText)
                    End Using
                    Me.lbFullPath.Text = SaveFilePath
                    MessageBox.Show("ファイルを保存しました。", "実行結果の保存(UTF-16 LE)")
                End If
            End Using

        Catch ex As Exception
            MessageBox.Show(Err.Description)
        End Try
    End Sub

    Private Sub btShiftJISCharacter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btShiftJISCharacter.Click
        Try
            Dim sjisCode As String = ""
            Dim charData As String = ""
            Dim byteCharacter() As Byte = New Byte() {}
            Dim setE As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
            sjisCode = tbShiftJISCode.Text
            ' Converting the whole entry first makes non-hex input throw before any bytes are
            ' built; the value itself is not used further.
            Dim i0 As Integer = Convert.ToInt32(sjisCode, 16)
            ' More than two digits are read as lead and trail bytes from the first four digits, so
            ' "82A0" gives {82, A0} and any digits past four are ignored. Otherwise the first two
            ' digits form one byte, and a one-digit entry makes Substring throw.
            If sjisCode.Length > 2 Then
                Dim d1 As Integer = Convert.ToInt32(sjisCode.Substring(0, 2), 16)
                Dim d2 As Integer = Convert.ToInt32(sjisCode.Substring(2, 2), 16)
                byteCharacter = New Byte() {Convert.ToByte(d1), Convert.ToByte(d2)}
            Else
                Dim d As Integer = Convert.ToInt32(sjisCode.Substring(0, 2), 16)
                byteCharacter = New Byte() {Convert.ToByte(d)}
            End If
            charData = setE.GetString(byteCharacter)

            ' SelectedText inserts at tb1's caret, replacing any selection.
            tb1.SelectedText = charData

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub btUnicodeCharacter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btUnicodeCharacter.Click
        Try
            Dim strUnicode As String = tbUnicodeCode.Text

            ' Input is normalized before MJUnicodeMatchCheck: uppercased, "U+" turned into "Ux",
            ' and spaces and commas turned into underscores, so a list such as "U+2C123 E0101"
            ' arrives underscore-joined.
            strUnicode = strUnicode.ToUpper()
            strUnicode = strUnicode.Replace("U+", "Ux")
            strUnicode = strUnicode.Replace(" ", "_")
            strUnicode = strUnicode.Replace(",", "_")
            Dim strUnicodeMatch As String = MJUnicodeMatchCheck(strUnicode)

            Dim strUCS As String = ""
            Dim strMJ_UCS As String = ""
            Dim strMJUnicodeChar As String = ""
            ' The branches are tested in order on the checked value: a leading "M" is treated as
            ' an MJ number, a leading "U" drops two characters and is decoded as hex, six
            ' characters get an "MJ" prefix, four or five are decoded only if the check left the
            ' length unchanged, and more than eight are decoded as joined hex. Anything else,
            ' including seven or eight characters, is treated as a hentaigana reading. An empty
            ' value makes Substring(0, 1) throw and the error is shown.
            If strUnicodeMatch.Substring(0, 1) = "M" Then
                strMJ_UCS = MJNumberToUCS(strUnicodeMatch)
                strMJUnicodeChar = UCSToString6(strMJ_UCS.Substring(2))
            ElseIf strUnicodeMatch.Substring(0, 1) = "U" Then
                strUCS = strUnicodeMatch.Substring(2)
                strMJUnicodeChar = UCSToString6(strUCS)
            ElseIf strUnicodeMatch.Length = 6 Then
                '6桁'
                strUCS = "MJ" & strUnicodeMatch
                strMJ_UCS = MJNumberToUCS(strUCS)
                strMJUnicodeChar = UCSToString6(strMJ_UCS.Substring(2))
            ElseIf strUnicodeMatch.Length = 4 Or strUnicodeMatch.Length = 5 Then
                If strUnicode.Length = strUnicodeMatch.Length Then
                    strMJUnicodeChar = UCSToString6(strUnicodeMatch)
                End If
            ElseIf strUnicodeMatch.Length > 8 Then
                strMJUnicodeChar = UCSToString6(strUnicodeMatch)

            Else
                '変体仮名用'

                Dim strHentaiganaArray() As String = HentaiganaOnkaToUCS(strUnicodeMatch).Split("/")
                Dim strHentaiganaChar As String = ""
                ' Stopping at Length - 2 skips the last piece produced by Split("/"); every
                ' decoded piece drops its first two characters before UCSToString6.
                For L As Integer = 0 To strHentaiganaArray.Length - 2
                    Dim tHentaiUCS As String = UCSToString6(strHentaiganaArray(L).Substring(2))
                    strHentaiganaChar &= tHentaiUCS
                Next
                strMJUnicodeChar = strHentaiganaChar
            End If
            tb1.SelectedText = strMJUnicodeChar

        Catch ex As Exception
            MessageBox.Show(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the character for an MJ number, a bare six-digit number, or hex with or without "U+"
    ''' at tb1's caret. If the input starts with a hiragana from U+3042 to U+3093, it instead
    ''' inserts every hentaigana variant for the first character of tbOnka, which may differ from
    ''' the argument, one at a time.
    ''' </summary>
    Private Sub UnicodeMJNumber2Character(ByVal str16 As String)
        Try
            str16 = str16.ToUpper
            Dim str1 As String = str16.Substring(0, 1)
            ' TextElementToUCS on the first character gives its hex, e.g. "M" becomes "004D" and
            ' then 0x4D, which is outside the hiragana range.
            Dim i1 As Integer = Convert.ToInt32(TextElementToUCS(str1), 16)
            If i1 >= &H3042 And i1 <= &H3093 Then
                Dim onkana As String = tbOnka.Text.Substring(0, 1)
                Dim strArray() As String = HentaiganaOnkaToUCS(onkana).Split("/")
                For k = 0 To strArray.Length - 2
                    Dim tUCS As String = UCSToString6(strArray(k).Substring(2))
                    tb1.SelectedText = tUCS
                Next
                Exit Sub
            End If

            Dim str1_2 As String = str16.Substring(0, 2)
            Dim strUCS As String = ""

            Dim strMJNumber As String = ""

            Dim strMJ_UCS As String = ""


            ' "MJ" input or any six characters not starting with "U+" counts as an MJ number; a
            ' six-character entry gets the prefix, so "000123" becomes "MJ000123".
            If str1_2 = "MJ" Or (str1_2 <> "U+" And str16.Length = 6) Then
                If str16.Length = 6 Then
                    strMJNumber = "MJ" & str16
                Else
                    strMJNumber = str16
                End If
                If str16.Substring(0, 4) = "MJ09" Then
                    '漢和古語いてん'
                    strMJ_UCS = MJNumberToUCS(str16)
                    strUCS = UCSToString6(strMJ_UCS.Substring(2))
                Else
                    strMJ_UCS = MJNumberToUCS(strMJNumber)
                    strUCS = UCSToString6(strMJ_UCS.Substring(2))
                End If

            Else
                If str1_2 = "U+" Then
                    '(追加)'
                    str16 = str16.Substring(2)
                End If
                ' Everything else is decoded as hex after removing a "U+" prefix. An input shorter
                ' than two characters makes Substring(0, 2) throw and the error is shown.
                strUCS = UCSToString6(str16)
            End If
            tb1.SelectedText = strUCS
        Catch ex As Exception
            MessageBox.Show(Err.Description)
        End Try
    End Sub


    ''' <summary>
    ''' Returns the character for an MJ number or a bare six-digit number, with "■" for input
    ''' MJ6Check rejects or other shapes. A hiragana start from U+3042 to U+3093 instead inserts
    ''' each hentaigana variant for tbOnka's first character into tb1 and returns "". An empty
    ''' lookup result shows a notice and is still returned as "". Any exception returns Nothing.
    ''' </summary>
    Private Function MJNumberKana2Character(ByVal str16 As String) As String
        Try
            Dim strMJ16 As String = ""
            Dim strUCS As String = ""

            str16 = str16.ToUpper()
            Dim str1 As String = str16.Substring(0, 1)
            Dim i1 As Integer = Convert.ToInt32(TextElementToUCS(str1), 16)

            '仮名入力
            If i1 >= &H3042 And i1 <= &H3093 Then
                Dim onkana As String = tbOnka.Text.Substring(0, 1)
                Dim strArray() As String = HentaiganaOnkaToUCS(onkana).Split("/")

                For k = 0 To strArray.Length - 2
                    Dim tUCS As String = UCSToString6(strArray(k).Substring(2))
                    tb1.SelectedText = tUCS
                Next
                Return strUCS
            End If

            If str16.Substring(0, 2) = "MJ" Then
                '(1)MJ
                Dim chk As Integer = MJ6Check(str16.Substring(2))
                ' MJ6Check returns 1 only when six digits sit at the start of the text after "MJ".
                If chk = 1 Then
                    strMJ16 = MJNumberToUCS(str16)
                    strUCS = UCSToString6(strMJ16.Substring(2))
                Else
                    '漏れ '
                    strUCS = "■"
                End If
            ElseIf str16.Length = 6 Then
                '(2)第2水準 文字基盤漢字 MJ10101～'
                Dim chk As Integer = MJ6Check(str16)
                If chk = 1 Then
                    str16 = "MJ" & str16
                    strMJ16 = MJNumberToUCS(str16)
                    strUCS = UCSToString6(strMJ16.Substring(2))
                Else
                    '漏れ '
                    strUCS = "■"
                End If
            Else
                strUCS = "■"
            End If

            If strUCS = "" Then
                MessageBox.Show("文字基盤外", "文字入力")
            End If
            If strUCS Is Nothing Then
                strUCS = "■"
            End If

            Return strUCS
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Returns 1 when the text starts with six digits or with "MJ" and six digits (any case),
    ''' otherwise 0. The ^ anchor ties the match to position 0, so the count never exceeds one and
    ''' any trailing characters are ignored: "1234567" still gives 1, "MJ01" gives 0. Exceptions
    ''' give 0.
    ''' </summary>
    Private Function MJ6Check(ByVal str16 As String) As Integer
        Try
            Dim r As New Regex("^[0-9]{6}|^MJ[0-9]{6}", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim m As MatchCollection = r.Matches(str16)
            Dim mHit As Match = r.Match(str16)

            Dim strGetMJNumber(m.Count - 1) As String
            Dim i As Integer = 0


            '(2)MJ番号の場合'
            While mHit.Success
                strGetMJNumber(i) = mHit.Value
                mHit = mHit.NextMatch()
                i += 1
            End While

            Return i
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Decodes hex after an optional "U+" prefix. Unprefixed input of 12 characters or more returns
    ''' "■", and input shorter than two characters throws in Substring and returns Nothing.
    ''' </summary>
    Private Function UnicodeKana2Character(ByVal str16 As String) As String
        Try
            '(3)Unicodeの場合'
            Dim strMJUCS As String = ""
            Dim strUnicodeChar As String = ""


            If str16.Substring(0, 2) = "U+" Then
                'U+対応'
                str16 = str16.Substring(2)
                strUnicodeChar = UCSToString6(str16)
            Else
                If str16.Length < 12 Then
                    strUnicodeChar = UCSToString6(str16)
                Else
                    strUnicodeChar = "■"
                End If
            End If

            Return strUnicodeChar

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Sub btShiftJISGaiji2MJUCSChar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btShiftJISGaiji2MJUCSChar.Click
        Try
            ' ShiftJISGaiji2MJUCSCharacter runs on tb1's text first; only after it returns is
            ' frmShiftJISGaiji.tb3 read and its MJ tokens converted into tb4 and tb5.
            ShiftJISGaiji2MJUCSCharacter(tb1.Text)
            MJMatchToUCSMJCharacter(frmShiftJISGaiji.tb3.Text)
        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try
    End Sub


End Class
