' Loads three lookup tables when the form opens and uses them to turn text into code page 932
' codes, MJ numbers and Unicode characters. Form1_Load fills arrayMJMap and arrayHentaigana from
' embedded text data and arrayShift932Gaiji from a CSV file. These arrays are shared by the lookup
' functions, so they must be filled before any conversion button is used. btCSVTXTRead_Click can
' later replace the code page 932 table with another CSV. ShiftJISGaiji2MJUCSCharacter writes MJ
' numbers into frmShiftJISGaiji.tb3, and btMatch_Click then turns those numbers into characters.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class Form1

    ''' <summary>
    ''' Each loader catches its own exceptions and shows the message, so one table that fails to
    ''' load does not stop the loaders after it or the focus setup.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            MJ601Split()

            HentaiganaSplit()

            CSVTXTReadSplit()

            ' Select() with no arguments gives each box focus in turn; the later Select(start,
            ' length) calls then place the caret.
            tb1.Select()
            tbShiftJISCode.Select()

            ' A length of 0 puts the caret at the end without selecting text.
            tb1.Select(tb1.Text.Length, 0)
            tbShiftJISCode.Select(tbShiftJISCode.Text.Length, 0)

            lbFont.Text = "[フォント名] IPAmj明朝 24"

            ' Focus moves through the button and finally rests on tbShiftJISCode, so typing starts
            ' there.
            btShiftJISCharacter.Select()
            tbShiftJISCode.Select()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rows are separated by "/" and fields by ",". The three chunks are appended to arrayMJMap in
    ''' order.
    ''' </summary>
    Private Sub MJ601Split()
        Try
            Dim strData As String = ""
            Dim arrayRowCount As Integer = 0
            Dim arrayRowCountSum As Integer = 0
            Dim arrayIndex As Integer = 0

            ' arrayIndex is not reset between chunks. Chunks of 3 and 2 rows give ReDim sizes of 3
            ' and then 5, filling indexes 0 to 4.
            For no As Integer = 0 To 2
                Select Case no
                    Case 0
                        Dim mjCV01 As New MJ601_01
                        strData = mjCV01.TextData
                    Case 1
                        Dim mjCV02 As New MJ601_02
                        strData = mjCV02.TextData
                    Case 2
                        Dim mjCV03 As New MJ601_03
                        strData = mjCV03.TextData
                End Select

                ' Only CR is stripped. A row with fewer than six fields throws, and loading stops
                ' at that row.
                strData = strData.Replace(vbCr, "")
                Dim arrayData() As String = strData.Split("/"c)

                arrayRowCount = arrayData.Length '行数

                arrayRowCountSum = arrayRowCountSum + arrayRowCount
                ReDim Preserve arrayMJMap(arrayRowCountSum - 1)

                For i As Integer = 0 To arrayData.Length - 1
                    Dim arrayDataAll() As String = arrayData(i).Split(","c)


                    ' The second argument joins fields 4 and 5. Fields "X" and "Y" give "X_:U+Y".
                    arrayMJMap(arrayIndex) = New MJDataMap(arrayDataAll(0), arrayDataAll(4) & "_:U+" & arrayDataAll(5), arrayDataAll(1), arrayDataAll(2), arrayDataAll(3), arrayDataAll(4), arrayDataAll(5), "", "")
                    arrayIndex = arrayIndex + 1
                Next
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same "/" and "," format as MJ601Split, with nine fields per row. The ReDim without
    ''' Preserve replaces any earlier contents.
    ''' </summary>
    Private Sub HentaiganaSplit()
        Try
            Dim mjIH As New MJIH00201
            Dim strData As String = mjIH.TextData
            strData = strData.Replace(vbCr, "")
            Dim arrayData() As String = strData.Split("/"c)

            ReDim arrayHentaigana(arrayData.Length - 1)

            For i As Integer = 0 To arrayData.Length - 1
                Dim arrayDataAll() As String = arrayData(i).Split(","c)

                arrayHentaigana(i) = New Hentaigana(arrayDataAll(0), arrayDataAll(1), arrayDataAll(2), arrayDataAll(3), arrayDataAll(4), arrayDataAll(5), arrayDataAll(6), arrayDataAll(7), arrayDataAll(8))

            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The path is relative, so it resolves against the current working directory. If the file is
    ''' missing, the message is shown and arrayShift932Gaiji stays as it was.
    ''' </summary>
    Private Sub CSVTXTReadSplit()
        Try
            Dim pathCSV As String = ".\data\ShiftJIS_Unicode_Gaiji.csv"
            Dim sjisEnc As Encoding = Encoding.UTF8
            Dim strData As String = File.ReadAllText(pathCSV, sjisEnc)
            strData = strData.Replace(vbCr, "")
            Dim arrayData() As String = strData.Split(ControlChars.Lf)

            ' The last element of the split is skipped. "a\nb\n" splits into three pieces, the
            ' last of them empty, and yields two rows.
            ReDim arrayShift932Gaiji(arrayData.Length - 1 - 1)
            For i As Integer = 0 To arrayData.Length - 1 - 1
                Dim arrayDataAll() As String = arrayData(i).Split(","c) '列数
                arrayShift932Gaiji(i) = New Shift932Gaiji(arrayDataAll(0), arrayDataAll(1), arrayDataAll(2), arrayDataAll(3))
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub btCSVTXTRead_Click(sender As Object, e As EventArgs) Handles btCSVTXTRead.Click
        Try
            Dim pathCSV As String = ".\data\ShiftJISGaiji2MJCharacter.csv"
            ' This file is read with code page 932, unlike the UTF-8 table at load. The parsed
            ' rows replace arrayShift932Gaiji.
            Dim sjisEnc As Encoding = Encoding.GetEncoding(932) 'CodePage932_Shift_JIS
            Dim strData As String = File.ReadAllText(pathCSV, sjisEnc)
            strData = strData.Replace(vbCr, "")
            Dim arrayData() As String = strData.Split(ControlChars.Lf)

            ' The same rule applies here: the last element after splitting on LF is skipped, and
            ' each row needs at least four fields.
            ReDim arrayShift932Gaiji(arrayData.Length - 1 - 1)
            For i As Integer = 0 To arrayData.Length - 1 - 1
                Dim arrayDataAll() As String = arrayData(i).Split(","c) '列数
                arrayShift932Gaiji(i) = New Shift932Gaiji(arrayDataAll(0), arrayDataAll(1), arrayDataAll(2), arrayDataAll(3))
            Next
            ' This message appears only after every row has parsed; a parse error shows the
            ' exception text instead.
            MessageBox.Show("Shift_JIS外字領域のデータを読み込みました。", "Shift_JIS外字 to MJ文字情報基盤")
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True if any byte of the code page 932 encoding is 3F. Characters the code page
    ''' cannot represent encode to "?" (3F) by default, and trail bytes of two-byte codes are 40 or
    ''' higher, so a 3F comes from a real "?" or from a character that was replaced.
    ''' </summary>
    Private Function ShiftJIS_Check(strS As String) As Boolean
        Try
            Dim bs As Byte() = Encoding.GetEncoding(932).GetBytes(strS)
            Dim c1 As String = ""
            Dim c2 As String = ""
            Dim bln As Boolean = False

            ' An odd last byte is read as both c1 and c2 of its pass, so it is checked too.
            For i As Integer = 0 To bs.Length - 1 Step 2
                ' Padding with "00" and keeping the last two characters gives two-digit uppercase
                ' hex: byte 5 gives "005", then "05".
                Dim b1 As String = "00" & Convert.ToString(bs(i), 16).ToUpper()
                c2 = "00" & Convert.ToString(bs(Math.Min(i + 1, bs.Length - 1)), 16).ToUpper()
                c1 = b1.Substring(b1.Length - 2, 2)
                c2 = c2.Substring(c2.Length - 2, 2)
                If c1 = "3F" Or c2 = "3F" Then
                    bln = True
                    Exit For
                End If
            Next i
            Return bln
        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Sub btShiftJISCode4_Click(sender As Object, e As EventArgs) Handles btShiftJISCode4.Click
        ' Converts the text of tb1; the results appear on frmShiftJISGaiji.
        ShiftJISGaiji2MJUCSCharacter(tb1.Text)
    End Sub

    ''' <summary>
    ''' Splits the text into one- or two-byte code page 932 codes. tb2 shows them in hex separated by
    ''' spaces, and tb3 shows the text with user-defined codes replaced by MJ values.
    ''' </summary>
    Private Sub ShiftJISGaiji2MJUCSCharacter(ShiftJISCode As String)
        Try
            Dim strShiftJIS As String = ShiftJISCode

            ' Characters that code page 932 cannot represent become byte 3F and show up as code
            ' "3F".
            Dim bs As Byte() = Encoding.GetEncoding(932).GetBytes(strShiftJIS)
            Dim c1 As String = ""
            Dim c2 As String = ""
            ' Each character takes one or two bytes, so bs.Length + 1 slots always hold every code;
            ' arrayCode is cut to the codes read, plus one slot that stays Nothing.
            Dim cCount As Integer = bs.Length
            Dim arrayCode(cCount) As String

            Dim arrayChar(cCount) As String

            Dim arrayMJ(cCount) As String

            Dim ca As Integer = 0
            ' A lead byte (81-9F, E0-FC) and the byte after it make one code; any other byte, such
            ' as ASCII or half-width kana, is a one-byte code of its own.
            For i As Integer = 0 To bs.Length - 1
                ' Byte 0x0A becomes "00A" and is then cut to "0A" at the Substring below.
                c1 = "00" & Convert.ToString(bs(i), 16).ToUpper()
                c2 = ""
                ' The check i < bs.Length - 1 makes a lead byte that is the very last byte a
                ' one-byte code rather than reading past the array.
                If ((bs(i) >= &H81 And bs(i) <= &H9F) Or (bs(i) >= &HE0 And bs(i) <= &HFC)) And i < bs.Length - 1 Then
                    c2 = "00" & Convert.ToString(bs(i + 1), 16).ToUpper()
                    c2 = c2.Substring(c2.Length - 2, 2)
                    ' Skips the trail byte. "A" followed by the two bytes 88 9F gives the codes
                    ' "41" and "889F".
                    i = i + 1
                End If
                c1 = c1.Substring(c1.Length - 2, 2)
                arrayCode(ca) = (c1 & c2)
                ' Every code is decoded and looked up in the table, whichever branch later uses
                ' it. A lookup with no matching row yields "".
                arrayChar(ca) = ShiftJISCode2Char(c1 & c2)
                arrayMJ(ca) = ShiftJIS2MJNumber(c1 & c2)
                ca = ca + 1
            Next
            ReDim Preserve arrayCode(ca)
            Dim strCode As String = ""
            For i As Integer = 0 To arrayCode.Length - 1
                strCode = strCode & arrayCode(i) & " "
            Next
            frmShiftJISGaiji.tb2.Text = strCode

            Dim arrayCombineM(cCount) As String

            Dim strCombineM As String = ""
            ' A Nothing slot converts to 0 and takes the else branch, adding nothing to the text.
            ' In strCode it still adds a trailing space.
            For i As Integer = 0 To arrayCode.Length - 1
                ' The code "889F" parses to 34975, which is outside F040-F9FC, so its decoded
                ' character is used.
                Dim sjisValue As Integer = Convert.ToInt32(arrayCode(i), 16)
                ' Only codes F040 through F9FC, the code page 932 user-defined area, take the MJ
                ' value from the CSV table. Every other code shows its decoded character. A
                ' user-defined code with no CSV row adds nothing to the text.
                If sjisValue > &HF03F And sjisValue < &HF9FD Then
                    arrayCombineM(i) = arrayMJ(i)
                Else
                    arrayCombineM(i) = arrayChar(i)
                End If
                strCombineM = strCombineM & arrayCombineM(i)
            Next
            ' tb3 is the text that btMatch_Click later searches for MJ numbers.
            frmShiftJISGaiji.tb3.Text = strCombineM

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Function ShiftJISCode2Char(str932 As String) As String
        Try
            Dim strCode As String = str932
            Dim SJIS As Encoding = Encoding.GetEncoding(932)
            ' Parsing the whole string first means any non-hex input throws and returns "".
            Dim i As Integer = Convert.ToInt32(strCode, 16)
            ' Two hex digits are a one-byte character; otherwise the first four hex digits are
            ' used. Any other short or non-hex string returns "".
            If strCode.Length = 2 Then Return SJIS.GetString({Convert.ToByte(i)})
            ' "889F" becomes the two bytes 0x88 and 0x9F, which are decoded together as one code
            ' page 932 character.
            Dim cAb1 As Integer = Convert.ToInt32(strCode.Substring(0, 2), 16)
            Dim cAb2 As Integer = Convert.ToInt32(strCode.Substring(2, 2), 16)
            Dim bytes() As Byte = {Convert.ToByte(cAb1), Convert.ToByte(cAb2)}
            Return SJIS.GetString(bytes)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Scans arrayShift932Gaiji and compares dicS932 by string equality, so the table must hold
    ''' codes written the same way as those built in ShiftJISGaiji2MJUCSCharacter, such as "F040".
    ''' When several rows match, the last one wins. No match, or an unloaded table, gives "".
    ''' </summary>
    Private Function ShiftJIS2MJNumber(strShiftJIS As String) As String
        Try
            Dim selectData = From sjisGaiji As Shift932Gaiji In arrayShift932Gaiji
                             Where sjisGaiji.dicS932 = strShiftJIS
                             Select sjisGaiji
            Dim strMJ As String = ""
            For Each sD In selectData
                strMJ = sD.dicMJ
            Next
            Return strMJ
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Works like ShiftJIS2MJNumber but returns the MJ and Unicode columns joined by "$", taken
    ''' from the last matching row.
    ''' </summary>
    Private Function ShiftJIS2MJNumberUCS(strShiftJIS As String) As String
        Try
            Dim selectData = From sjisGaiji As Shift932Gaiji In arrayShift932Gaiji
                             Where sjisGaiji.dicS932 = strShiftJIS
                             Select sjisGaiji
            Dim strMJ As String = ""
            For Each sD In selectData
                Dim strMJUCS As String = sD.dicMJ
                Dim strUCS As String = sD.dicUnicode
                strMJ = strMJUCS & "$" & strUCS
            Next
            Return strMJ
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' This is the reverse lookup: it matches on the dicUnicode column and returns dicMJ from the
    ''' last matching row, or "".
    ''' </summary>
    Private Function UCS2MJNumber(strUCS As String) As String
        Try
            Dim selectData = From sjisGaiji As Shift932Gaiji In arrayShift932Gaiji
                             Where sjisGaiji.dicUnicode = strUCS
                             Select sjisGaiji
            Dim strMJ As String = ""
            For Each sD In selectData
                strMJ = sD.dicMJ
            Next
            Return strMJ
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Sub btMatch_Click(sender As Object, e As EventArgs) Handles btMatch.Click
        Try
            ' Matches are case-insensitive. mc.Count sizes the array, and Match/NextMatch walk the
            ' same matches to fill it.
            Dim reg As Regex = New Regex("MJ[0-9]{6}", RegexOptions.IgnoreCase)
            Dim mc As MatchCollection = reg.Matches(frmShiftJISGaiji.tb3.Text)
            Dim mt As Match = reg.Match(frmShiftJISGaiji.tb3.Text)
            Dim strMJArray(mc.Count - 1) As String
            Dim i As Integer = 0
            While mt.Success
                strMJArray(i) = mt.Value
                mt = mt.NextMatch()
                i = i + 1
            End While
            Dim strText As String = frmShiftJISGaiji.tb3.Text
            Dim strText2 As String = frmShiftJISGaiji.tb3.Text
            For j As Integer = 0 To i - 1
                Dim strUCS As String = MJNumberToUCS(strMJArray(j))
                ' Substring(2) drops the first two characters of the looked-up value. A result
                ' shorter than two characters throws, and then neither tb4 nor tb5 is written.
                Dim strUCSCharacter As String = UCSToString6(strUCS.Substring(2))
                ' Replace changes every occurrence, so a repeated MJ number is fully replaced on
                ' its first pass and later passes find nothing.
                strText = strText.Replace(strMJArray(j), strUCS)
                strText2 = strText2.Replace(strMJArray(j), strUCSCharacter)
            Next
            frmShiftJISGaiji.tb4.Text = strText
            Me.tb5.Text = strText2
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub btMJMatchTest_Click(sender As Object, e As EventArgs) Handles btMJMatchTest.Click
        Try
            Dim strMJData As String = tbUnicodeCode.Text
            ' Normalising happens before matching: "u+3405" becomes "U+3405" and then "Ux3405",
            ' and spaces and commas become "_", so a pair of codes matches the underscore
            ' patterns.
            strMJData = strMJData.ToUpper()
            strMJData = strMJData.Replace("U+", "Ux")
            strMJData = strMJData.Replace(" ", "_")
            strMJData = strMJData.Replace(",", "_")
            Dim strParsertag As String = MJUnicodeMatchCheck(strMJData)
            Dim strUnicodeNumber As String = ""
            Dim strMJUnicode As String = ""
            Dim strUCSCharacter As String = ""
            ' Hex digits never include M or U, so a tag starting with either letter can only come
            ' from the MJ or Ux alternatives.
            If strParsertag.Substring(0, 1) = "M" Then 'MJ000002 -> U+3405   -> 㐅
                strMJUnicode = MJNumberToUCS(strParsertag)
                strUCSCharacter = UCSToString6(strMJUnicode.Substring(2))
            ElseIf strParsertag.Substring(0, 1) = "U" Then
                '2つのUnicodeコードがある場合は _ をつける
                strUnicodeNumber = strParsertag.Substring(2)
                strUCSCharacter = UCSToString6(strUnicodeNumber)
            ElseIf strParsertag.Length = 6 Then
                strUnicodeNumber = "MJ" & strParsertag 'MJ000002 -> U+3405   -> 㐅
                strMJUnicode = MJNumberToUCS(strUnicodeNumber)
                strUCSCharacter = UCSToString6(strMJUnicode.Substring(2))
            ElseIf strParsertag.Length = 4 Or strParsertag.Length = 5 Then
                ' A four- or five-digit code is used only when it is the whole normalised input;
                ' otherwise nothing is inserted.
                If strMJData.Length = strParsertag.Length Then
                    strUCSCharacter = UCSToString6(strParsertag)
                End If
            ElseIf strParsertag.Length > 8 Then
                strUCSCharacter = UCSToString6(strParsertag) '0008_0008
            Else
                '平仮名
                Dim strHent As String() = HentaiganaOnkaToUCS(strParsertag).Split("/"c)
                Dim strHentU As String = ""
                For i As Integer = 0 To strHent.Length - 2
                    Dim strHentU6 As String = UCSToString6(strHent(i).Substring(2))
                    strHentU = strHentU & strHentU6
                Next
                strUCSCharacter = strHentU
            End If
            ' The character replaces the current selection in tb1, or is inserted at the caret
            ' when nothing is selected.
            tb1.SelectedText = strUCSCharacter
        Catch ex As Exception
            ' Err.Description is filled from the caught exception, so it shows the same text as
            ' ex.Message.
            MessageBox.Show(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Alternatives are tried in order at each position, so at a given position a six-digit number
    ''' wins over shorter hex forms. Only the first match in the string is returned, "■" when none
    ''' is found, and "" on error.
    ''' </summary>
    Private Function MJUnicodeMatchCheck(str16 As String) As String
        Try
            Dim reg As Regex = New Regex("[0-9]{6}|MJ[0-9]{6}|Ux[0-9A-F]{4,5}_[0-9A-F]{5}|[0-9A-F]{4,5}_[0-9A-F]{5}" _
                                         & "|Ux[0-9A-F]{4,5}|[0-9A-F]{4,5}|[あ-ん]", RegexOptions.IgnoreCase)
            Dim mc As MatchCollection = reg.Matches(str16)
            Dim mt As Match = reg.Match(str16)
            Dim strMJArray(mc.Count - 1) As String
            Dim i As Integer = 0
            While mt.Success
                strMJArray(i) = mt.Value
                mt = mt.NextMatch()
                i = i + 1
            End While
            Dim strM As String = ""
            If i > 0 Then strM = strMJArray(0) Else strM = "■"
            Return strM
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Follows the same steps as btMatch_Click for any string and returns the version in which each
    ''' MJ number is replaced by its character. Any failure returns "".
    ''' </summary>
    Private Function MJMatchToUCSCharacter(strCharacterMJNumber As String) As String
        Try
            Dim reg As Regex = New Regex("MJ[0-9]{6}", RegexOptions.IgnoreCase)
            Dim mc As MatchCollection = reg.Matches(strCharacterMJNumber)
            Dim mt As Match = reg.Match(strCharacterMJNumber)
            Dim strMJArray(mc.Count - 1) As String
            Dim i As Integer = 0
            While mt.Success
                strMJArray(i) = mt.Value
                mt = mt.NextMatch()
                i = i + 1
            End While
            Dim strText As String = strCharacterMJNumber
            Dim strText2 As String = strCharacterMJNumber
            For j As Integer = 0 To i - 1
                Dim strUCS As String = MJNumberToUCS(strMJArray(j))
                Dim strUCSCharacter As String = UCSToString6(strUCS.Substring(2))
                strText = strText.Replace(strMJArray(j), strUCS)
                strText2 = strText2.Replace(strMJArray(j), strUCSCharacter)
            Next
            Return strText2
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Class
