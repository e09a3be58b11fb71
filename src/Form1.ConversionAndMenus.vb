' Converts the text in the main text box into MJ character-information glyph names and an IPAmj明朝
' string, and provides the file, font and version menus around that conversion. Text reaches tb1
' through the Shift_JIS or UTF-16 open handlers. The Shift_JIS buttons turn each character into
' its code-page 932 hex code and replace codes in the F040–F9FC range with MJ data. They then pass
' the Form1.tb5 result on to the Unicode routines, where UnicodeGaiji2MJ splits text into text
' elements, pairs certain supplementary ideographs with a following variation selector, and maps
' private-use and unknown characters separately. Intermediate results go to tb2, tb3 and tb6 on
' frmShiftJISGaiji or frmUnicodeGaiji, while the final string lands in tb5 and can be saved as
' UTF-16 LE; the comparison dictionary lives in the shared arrayShift932Gaiji array, which
' ShiftJIS2UCS searches once the dictionary button has filled it.
Imports System.Globalization
Imports System.Text

Partial Public Class Form1

  '----------------------------------------------------------------------------------------------------
  Private Sub btShiftJISGaijiDictionalyOpen_Click(sender As System.Object, e As System.EventArgs) Handles btShiftJISGaijiDictionalyOpen.Click
    '
    ' Shift_JIS外字とUnicodeコードの対比辞書を開く
    '
    Try
      ' The path is relative, so it resolves against the process's current working directory,
      ' which need not be the executable's folder.
      Dim Shift932GaijiDicFile As String = ".\data\ShiftJISGaiji2MJCharacter_01.csv"   '対比辞書
      Dim Shift932 As Encoding = Encoding.GetEncoding(932)
      ' Removing every carriage return before splitting on line feeds lets the file use either
      ' CRLF or LF endings; each resulting element is one CSV row.
      Dim Shift932GaijiDicLinesText() As String = System.IO.File.ReadAllText(Shift932GaijiDicFile, Shift932).Replace(vbCr, "").Split(vbLf)
      ' The upper bound is the split count minus two, so the array gets one entry fewer than the
      ' split produced; this drops the empty element after a final line feed. Example: three rows
      ' plus a trailing newline split into four elements, giving bounds 0..2.
      ReDim arrayShift932Gaiji(Shift932GaijiDicLinesText.Length - 1 - 1)
      Dim LinesText() As String
      ' Same bound as the ReDim, so the loop fills every slot and never reads the final split
      ' element.
      For i As Integer = 0 To Shift932GaijiDicLinesText.Length - 1 - 1
        LinesText = Shift932GaijiDicLinesText(i).Split(",")
        ' Each row needs at least four comma-separated fields; a shorter row throws
        ' IndexOutOfRangeException, the Catch shows its message, and slots from that row onward
        ' stay unset.
        arrayShift932Gaiji(i) = New Shift932Gaiji(LinesText(0), LinesText(1), LinesText(2), LinesText(3))
      Next
      ' The confirmation appears only after every row has been parsed without an exception.
      MessageBox.Show("Shift_JIS外字領域のデータを読み込みました。", "Shift_JIS外字 to MJ文字情報基盤")
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
  End Sub

  '----------------------------------------------------------------------------------------------------
  Private Function ShiftJIS2UCS(strShiftJIS As String) As String
    '
    ' シフトJIS文字をUnicodeコードへ変換する
    ' 結果 = dicUnicode（正規化した際のUnicodeコード）
    '
    Try
      ' Linear search over the whole dictionary; the given string must equal an entry's dicS932
      ' text exactly, including letter case.
      Dim query = From n In arrayShift932Gaiji
                  Where strShiftJIS = n.dicS932
                  Select n
      Dim strUCS As String = ""
      ' Each match overwrites strUCS, so with duplicate dicS932 keys the last matching row in file
      ' order wins; with no match the empty string set above is returned.
      For Each r As Shift932Gaiji In query
        strUCS = r.dicUnicode
      Next
      Return strUCS
    Catch ex As Exception
      ' Any exception during the lookup, for example from an entry left unset by a failed load,
      ' also yields an empty string, so a caller cannot tell a failure from a missing entry.
      Return ""
    End Try
  End Function

  '----------------------------------------------------------------------------------------------------
  Private Sub ASCIIHankakuKana(strS As String)
    '
    ' ASCII文字、半角カナ、Shift_JIS 外字の入った文字列をアクティブ変換
    ' : Shift_JIS領域外の文字は、Shift_JIS外字に変換する。（ただし、Unicodeへの正規化はしない）
    '   Unicodeが使われてファイルをShift_JISで保存すると文字化けが起きるため。
    '
    Try
      ' maxLen counts UTF-16 code units, so both loops below work one code unit at a time.
      Dim maxLen As Integer = strS.Length
      Dim Shift932 As Encoding = Encoding.GetEncoding(932)
      Dim onestr As String = ""
      Dim Bytetype() As Byte = {}
      ' The bound is an upper bound, so each array has maxLen + 1 slots and the last one stays
      ' unused.
      Dim sjisHEXs(maxLen) As String                'Shift_JIS->16進数
      Dim onestrs(maxLen) As String
      Dim sjisRenewMJHEX(maxLen) As String          'MJ文字図形名、変換MJコード入り16進数（変換できなかったものは、Shift_JISのまま = .Renewed対応）
      Dim sjisHEXStr As String = ""                 'sjisHEXに使う16進数の文字列
      ' First pass: encode each code unit with code page 932 and record the character and its hex
      ' byte string at the same index, so the second pass can choose between them.
      For i As Integer = 0 To maxLen - 1
        '
        ' Shift_JISの1文字（1バイトor2バンイト)を取得し、
        ' 16進数（文字列）にする
        '
        onestr = strS.Substring(i, 1)              'Shift_JISの1文字を取り出す
        ' ASCII letters and half-width katakana yield one byte and full-width characters two, so
        ' sjisHEX ends up two or four hex digits long.
        Bytetype = Shift932.GetBytes(onestr)       'Shift_JISの1文字をバイト配列に変換する
        Dim sjisHEX As String = ""
        For k As Integer = 0 To Bytetype.Length - 1
          ' Prefixing "00" and keeping the last two digits pads each byte to exactly two
          ' upper-case digits. Example: byte 10 gives "A", then "00A", then "0A"; byte 0x82 gives
          ' "0082", then "82".
          Dim strHEX As String = "00" & Convert.ToString(Bytetype(k), 16).ToUpper '2，10=>16進数，大文字に変換
          strHEX = strHEX.Substring(strHEX.Length - 2, 2)  ' 16進数を抽出（下2桁のみ）
          sjisHEX = sjisHEX & strHEX
        Next
        onestrs(i) = onestr
        sjisHEXs(i) = sjisHEX
        sjisHEXStr = sjisHEXStr & sjisHEXs(i) & " "
      Next
      ' tb2 gets the space-separated codes, trailing space included; for "Aあ" that is "41 82A0 ".
      frmShiftJISGaiji.tb2.Text = sjisHEXStr        '確認用2
      '
      ' Unicode文字図形用領域外の文字は、Unicode外字に変換する。
      '
      Dim sjisGaijiStart As Integer = &HF040
      ' The inclusive range F040–F9FC is the block treated here as Shift_JIS gaiji; only two-byte
      ' codes can fall inside it, because a one-byte code is at most FF.
      Dim sjisGaijiEnd As Integer = &HF9FC
      Dim sjisMJHEXStr As String = ""                 'sjisRenewMJHEXに使う16進数の文字列
      For i As Integer = 0 To maxLen - 1
        ' Parsing the hex back to an integer allows a numeric range test. Example: "F040" gives
        ' 61504, inside the range; "82A0" gives 33440, outside.
        Dim tgt As Integer = Convert.ToInt32(sjisHEXs(i), 16)
        ' A code inside the range is replaced by what ShiftJIS2MJNumber returns for its hex text;
        ' any other character is copied unchanged, so the result mixes original characters with MJ
        ' data.
        If tgt >= sjisGaijiStart And tgt <= sjisGaijiEnd Then
          '
          ' Unicode外字1文字を、Unicode外字（グリフ）に変換する。
          '
          sjisRenewMJHEX(i) = ShiftJIS2MJNumber(sjisHEXs(i))
        Else
          ' Unicode文字は、そのまま。
          sjisRenewMJHEX(i) = onestrs(i)
        End If
        ' Per-character results are joined in input order with no separator.
        sjisMJHEXStr = sjisMJHEXStr & sjisRenewMJHEX(i)

      Next
      ' The Shift_JIS-to-MJ save handlers later write this same text box to file.
      frmShiftJISGaiji.tb3.Text = sjisMJHEXStr
      ' tb5 belongs to this form, not frmShiftJISGaiji; it must be written before tb6 is derived
      ' from it, and the click handler reads it back after this method returns.
      tb5.Text = MJMatchToUCSCharacter(sjisMJHEXStr) ' Unicode外字図形名,合成文字図形名に変換した文字列　を、IPAmj明朝フォントの文字列（UCS表現）に変換
      frmShiftJISGaiji.tb6.Text = Character2UCS(tb5.Text)    'キャラクター用表示変換 
      '
      ' カーソルの位置を先頭にする
      '
      frmShiftJISGaiji.tb2.Focus()
      ' A zero-length selection at index 0 puts the caret at the start so the beginning of the hex
      ' list is visible.
      frmShiftJISGaiji.tb2.Select(0, 0)
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
  End Sub

  '----------------------------------------------------------------------------------------------------
  Private Sub btASCIIHankakuKana_Click(sender As System.Object, e As System.EventArgs) Handles btASCIIHankakuKana.Click
    '
    ' ASCII文字、半角カナ文字をUnicode正規化（MJ文字図形名で表示）する
    '
    Try
      Dim strSelect As String = tb1.Text
      ' The output form is shown first so the text boxes that ASCIIHankakuKana fills are visible.
      frmShiftJISGaiji.Show()
      ASCIIHankakuKana(strSelect)            'ASCII文字、半角カナ文字をアクティブ変換
      '
      ' 変換した Unicode図形文字を、MJ文字情報基盤フォントへ
      '
      Dim Renew2UCSString As String = tb5.Text
      ' Order matters: tb5 is read only after ASCIIHankakuKana has written it. Because that method
      ' catches its own errors, a failure there leaves tb5 with its previous content, which is
      ' then passed on here.
      UnicodeGaiji2MJ(Renew2UCSString)
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
  End Sub

  '----------------------------------------------------------------------------------------------------
  Private Sub ASCIIHankakuKanaGaiji(strS As String)
    '
    ' ASCII文字、半角カナ、Shift_JIS 外字の入った文字列をアクティブ変換
    ' : Shift_JIS領域外の文字は、Shift_JIS外字に変換する。（ただし、Unicodeへの正規化はしない）
    '   Unicodeが使われてファイルをShift_JISで保存すると文字化けが起きるため。
    '
    Try
      ' This variant shows the output form itself, in addition to the Show call in its click
      ' handler.
      frmShiftJISGaiji.Show()
      Dim maxLen As Integer = strS.Length
      Dim Shift932 As Encoding = Encoding.GetEncoding(932)
      Dim onestr As String = ""
      Dim Bytetype() As Byte = {}
      Dim sjisHEXs(maxLen) As String                'Shift_JIS->16進数
      Dim onestrs(maxLen) As String
      Dim sjisRenewMJHEX(maxLen) As String          'MJ文字図形名、変換MJコード入り16進数（変換できなかったものは、Shift_JISのまま = .Renewed対応）
      Dim sjisHEXStr As String = ""                 'sjisHEXに使う16進数の文字列
      '
      ' Shift_JISの1文字を取得して、16進数（文字列）にする。
      '
      For i As Integer = 0 To maxLen - 1
        '
        ' Shift_JISの1文字（1バイトor2バンイト)を取得し、16進数にする
        '
        onestr = strS.Substring(i, 1)              'Shift_JISの1文字を取り出す
        ' Same per-character code page 932 encoding as in ASCIIHankakuKana.
        Bytetype = Shift932.GetBytes(onestr)       'Shift_JISの1文字をバイト配列に変換する
        Dim sjisHEX As String = ""
        For k As Integer = 0 To Bytetype.Length - 1
          ' Same two-digit padding as in ASCIIHankakuKana, e.g. byte 5 gives "05".
          Dim strHEX As String = "00" & Convert.ToString(Bytetype(k), 16).ToUpper '2，10=>16進数，大文字に変換
          strHEX = strHEX.Substring(strHEX.Length - 2, 2)  ' 16進数を抽出（下2桁のみ）
          sjisHEX = sjisHEX & strHEX
        Next
        onestrs(i) = onestr
        sjisHEXs(i) = sjisHEX
        sjisHEXStr = sjisHEXStr & sjisHEXs(i) & " "
      Next
      frmShiftJISGaiji.tb2.Text = sjisHEXStr        '確認用2
      '
      ' Unicode外字領域外の文字は、Unicode外字に変換する。
      '
      Dim sjisGaijiStart As Integer = &HF040
      Dim sjisGaijiEnd As Integer = &HF9FC
      Dim sjisMJHEXStr As String = ""                 'sjisRenewMJHEXに使う16進数の文字列
      For i As Integer = 0 To maxLen - 1
        Dim tgt As Integer = Convert.ToInt32(sjisHEXs(i), 16)
        ' Same inclusive F040–F9FC test; only two-byte codes can pass it.
        If tgt >= sjisGaijiStart And tgt <= sjisGaijiEnd Then
          ' ShiftJIS2MJNumberUCS returns a "$"-separated string. When its first field is MJ999999
          ' there must be a second field, otherwise the index throws, the Catch shows the message,
          ' and tb3, tb5 and tb6 are not updated.
          Dim strArray() As String = ShiftJIS2MJNumberUCS(sjisHEXs(i)).Split("$")
          Dim target As String = ""
          ' When the first field is the MJ999999 marker, the second field is converted with
          ' UCSToString6; otherwise the first field itself becomes the replacement text.
          If strArray(0) = "MJ999999" Then
            target = UCSToString6(strArray(1))
          Else
            target = strArray(0)
          End If
          sjisRenewMJHEX(i) = target
        Else
          sjisRenewMJHEX(i) = onestrs(i)
        End If
        sjisMJHEXStr = sjisMJHEXStr & sjisRenewMJHEX(i)
      Next
      ' tb3 again receives the mixed string of unchanged characters and replacements, which the
      ' save handlers read.
      frmShiftJISGaiji.tb3.Text = sjisMJHEXStr
      tb5.Text = MJMatchToUCSCharacter(sjisMJHEXStr) ' Unicode外字図形名,合成文字図形名に変換した文字列　を、IPAmj明朝フォントの文字列（UCS表現）に変換
      frmShiftJISGaiji.tb6.Text = Character2UCS(tb5.Text)    'キャラクター用表示変換 
      '
      ' カーソルの位置を先頭にする
      '
      frmShiftJISGaiji.tb2.Focus()
      frmShiftJISGaiji.tb2.Select(0, 0)
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
  End Sub

  '----------------------------------------------------------------------------------------------------
  Private Sub btASCIIHankakuKanaGaiji_Click(sender As System.Object, e As System.EventArgs) Handles btASCIIHankakuKanaGaiji.Click
    '
    ' ASCII文字、半角カナ、Shift_JIS 外字の入った文字列をアクティブ変換
    '
    Try
      Dim strSelect As String = tb1.Text
      frmShiftJISGaiji.Show()
      ASCIIHankakuKanaGaiji(strSelect)            'ASCII文字、半角カナ、Shift_JIS 外字の入った文字列をアクティブ変換
      '
      ' 変換した Unicode外字図形名を、UnicodeGaijiに変換する。　(getUCS2MJNumberCharacter)
      '
      Dim Renew2UCSString As String = tb5.Text
      ' This handler passes tb5 to UnicodeGaiji2MJGaiji, whereas the other Shift_JIS button passes
      ' it to UnicodeGaiji2MJ.
      UnicodeGaiji2MJGaiji(Renew2UCSString)
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
  End Sub

  '----------------------------------------------------------------------------------------------------
  Private Sub tsmFileOpen_Shift_JIS_Click(sender As System.Object, e As System.EventArgs)
    '
    ' ShiftJISテキストファイルを開く
    '
    Dim filename As String = String.Empty
    Dim sFilePath As String = String.Empty
    ' The labels are cleared before the dialog opens, so cancelling leaves them blank; tb1 keeps
    ' its old text because filename stays empty unless OK is chosen.
    Try
      ' 開こうとしているファイルが存在し、読み取り可能か調べる
      ' ファイル名をクリア
      lbFullPath.Text = String.Empty
      lbFileName.Text = String.Empty
      '
      ' ダイアログボックスを生成して、パラメータ設定
      '
      Using openFileDialog1 As New OpenFileDialog

        'ダイアログボックスのタイトルを設定します。
        openFileDialog1.Title = "ファイルを開く"
        'ファイルが存在しない場合に警告を表示するようにします。
        openFileDialog1.CheckFileExists = True
        '評価時のファイルの種類
        openFileDialog1.Filter = "テキストファイル|*.txt"
        '
        ' ファイルを選択するダイアログを表示
        '
        If openFileDialog1.ShowDialog() = DialogResult.OK Then  'OK
          filename = openFileDialog1.FileName                           'ファイル名
          '
          ' ファイル名をラベルに表示
          '
          lbFullPath.Text = openFileDialog1.FileName                    'フルディレクトリ名＋ファイル名
          ' SafeFileName is the name without its directory, while lbFullPath shows the full path.
          lbFileName.Text = openFileDialog1.SafeFileName                '指定したファイル名
        End If
      End Using
      '
      ' ファイル名が入っていれば、Shift_JISファイル読み込む
      '
      If filename <> "" Then
        ' Shift_JISファイルの場合
        Dim enc As Encoding = Encoding.GetEncoding(932)   'shift_JIS
        ' Decodes the whole file as code page 932 in one read; File.ReadAllText still honours a
        ' byte order mark if the file has one.
        Dim contents As String = System.IO.File.ReadAllText(filename, enc)
        tb1.Text = contents
        ' Places the caret at the beginning without selecting any text.
        tb1.Select(0, 0)
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
  End Sub

  '----------------------------------------------------------------------------------------------------
  Private Sub tsmFileOpen_Unicode_Click(sender As System.Object, e As System.EventArgs) Handles tsmFileOpen_Unicode.Click
    '
    ' Unicodeテキストファイルを開く
    '
    Dim filename As String = String.Empty
    Dim sFilePath As String = String.Empty
    Try
      ' 開こうとしているファイルが存在し、読み取り可能か調べる
      ' ファイル名をクリア
      lbFullPath.Text = String.Empty
      lbFileName.Text = String.Empty
      '
      ' ダイアログボックスを生成して、パラメータ設定
      '
      Using openFileDialog1 As New OpenFileDialog

        'ダイアログボックスのタイトルを設定します。
        openFileDialog1.Title = "ファイルを開く"
        'ファイルが存在しない場合に警告を表示するようにします。
        openFileDialog1.CheckFileExists = True
        '評価時のファイルの種類
        openFileDialog1.Filter = "テキストファイル|*.txt"
        '
        ' ファイルを選択するダイアログを表示
        '
        If openFileDialog1.ShowDialog() = DialogResult.OK Then  'OK
          filename = openFileDialog1.FileName                           'ファイル名
          '
          ' ファイル名をラベルに表示
          '
          lbFullPath.Text = openFileDialog1.FileName                    'フルディレクトリ名＋ファイル名
          lbFileName.Text = openFileDialog1.SafeFileName                '指定したファイル名
        End If
      End Using
      '
      ' ファイル名が入っていれば、Unicodeファイル読み込む
      '
      If filename <> "" Then
        ' Encoding.Unicode is UTF-16 little-endian; a file without a byte order mark is decoded as
        ' little-endian.
        Dim enc As Encoding = Encoding.Unicode                  'UTF-16
        Dim contents As String = System.IO.File.ReadAllText(filename, enc)
        tb1.Text = contents
        tb1.Select(0, 0)
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
  End Sub

  '----------------------------------------------------------------------------------------------------
  Private Sub tsmSave_ShiftJIS_Click(sender As System.Object, e As System.EventArgs)
    '
    ' Shift_JISでShift_JISテキストファイルを保存する。
    '
    Dim filename As String = String.Empty
    Dim strText As String = tb1.Text       '結果のテキスト
    Try
      Using SaveFileDialog1 As New SaveFileDialog()
        'ダイアログボックスのタイトルを設定します。
        SaveFileDialog1.Title = "名前を付けて保存 (Shift_JIS)"
        '評価時のファイルの種類
        SaveFileDialog1.Filter = "テキストファイル|*.txt"
        '
        ' ダイアログの表示
        '
        If (SaveFileDialog1.ShowDialog() = DialogResult.OK) Then
          '
          ' Shift_JISで保存する
          '
          filename = SaveFileDialog1.FileName
          ' The name "Shift_JIS" resolves to code page 932, the same encoding the Shift_JIS open
          ' handler reads with.
          Dim enc As Encoding = Encoding.GetEncoding("Shift_JIS")
          ' Passing False for append overwrites any existing file at the chosen path.
          Using sw As New System.IO.StreamWriter(filename, False, enc)
            ' WriteLine adds a line break after the text, so the file ends with one more newline
            ' than the box held.
            sw.WriteLine(strText)
          End Using
          '
          ' ファイル名をラベルに表示
          '
          lbFullPath.Text = filename
        End If
      End Using
    Catch
      ' The parameterless Catch takes its message from the VB Err object, which holds the caught
      ' exception's description.
      MessageBox.Show(Err.Description)
    End Try
  End Sub

  '----------------------------------------------------------------------------------------------------
  Private Sub tsmSave_UTF16LE_Click(sender As System.Object, e As System.EventArgs) Handles tsmSave_UTF16LE.Click
    '
    ' Unicodeでテキストファイルを保存する。
    '
    Dim filename As String = String.Empty
    Dim strText As String = tb1.Text       '結果のテキスト
    Try
      Using SaveFileDialog1 As New SaveFileDialog()
        'ダイアログボックスのタイトルを設定します。
        SaveFileDialog1.Title = "名前を付けて保存 (UTF-16 LE)"
        '評価時のファイルの種類
        SaveFileDialog1.Filter = "テキストファイル|*.txt"
        '
        ' ダイアログの表示
        '
        If (SaveFileDialog1.ShowDialog() = DialogResult.OK) Then
          '
          ' Unicodeファイルで保存する
          '
          filename = SaveFileDialog1.FileName
          ' StreamWriter writes the UTF-16 LE byte order mark FF FE at the start of the new file.
          Dim enc As Encoding = Encoding.Unicode
          Using sw As New System.IO.StreamWriter(filename, False, enc)
            sw.WriteLine(strText)
          End Using
          '
          ' ファイル名をラベルに表示
          '
          lbFullPath.Text = filename
        End If
      End Using
    Catch
      MessageBox.Show(Err.Description)
    End Try
  End Sub

  '----------------------------------------------------------------------------------------------------
  Private Sub tsmResultSave_UTF16LE_Click(sender As System.Object, e As System.EventArgs) Handles tsmResultSave_UTF16LE.Click
    '
    ' Unicodeでテキストファイルを保存する。(結果テキスト用)
    '
    Dim filename As String = String.Empty
    ' This handler saves the final IPAmj明朝 result from tb5, not the input text in tb1.
    Dim strText As String = tb5.Text       '最後段結果のテキスト
    Try
      Using SaveFileDialog1 As New SaveFileDialog()
        'ダイアログボックスのタイトルを設定します。
        SaveFileDialog1.Title = "名前を付けて保存 (UTF-16 LE)"
        '評価時のファイルの種類
        SaveFileDialog1.Filter = "テキストファイル|*.txt"
        '
        ' ダイアログの表示
        '
        If (SaveFileDialog1.ShowDialog() = DialogResult.OK) Then
          '
          ' Unicodeファイルで保存する
          '
          filename = SaveFileDialog1.FileName
          Dim enc As Encoding = Encoding.Unicode
          Using sw As New System.IO.StreamWriter(filename, False, enc)
            sw.WriteLine(strText)
          End Using
          '
          ' ファイル名をラベルに表示
          '
          lbFullPath.Text = filename
        End If
      End Using
    Catch
      MessageBox.Show(Err.Description)
    End Try
  End Sub

  '----------------------------------------------------------------------------------------------------
  Private Sub tsmExit_Click(sender As System.Object, e As System.EventArgs) Handles tsmExit.Click
    '
    ' 閉じるボタン
    '
    Try
      ' Ends the message loop and closes every open form, including the result forms.
      Application.Exit()
    Catch
      MessageBox.Show(Err.Description)
    End Try
  End Sub

  '----------------------------------------------------------------------------------------------------
  Private Sub tsmMeinTextBoxFont_Click(sender As System.Object, e As System.EventArgs) Handles tsmMeinTextBoxFont.Click
    '
    ' フォント名とフォントサイズを設定する。
    '
    Try
      '
      ' フォント選択画面を表示する。
      '
      Using fd As New FontDialog()
        '色選択を表示する。
        fd.ShowColor = True
        ' Loading the current font and colour makes the dialog open on tb1's present settings.
        fd.Font = tb1.Font
        fd.Color = tb1.ForeColor
        '存在しないフォントやスタイルを選択された場合にエラーメッセージを表示する
        fd.FontMustExist = True
        If (fd.ShowDialog() = DialogResult.OK) Then
          'ダイアログでOKボタンで閉じた場合は、フォントを変更する
          tb1.Font = fd.Font
          ' tb5 always uses IPAmj明朝 in regular style and takes only the chosen size, since its
          ' contents are converted for that font.
          tb5.Font = New Font("IPAmj明朝", fd.Font.Size, FontStyle.Regular)
          tb1.ForeColor = fd.Color
          ' Convert.ToUInt32 on the Single size rounds to the nearest whole number, with ties
          ' going to the even value, so 10.5 shows as 10 and 11.5 as 12.
          lbFont.Text = "[フォント名] " & fd.Font.Name & " " & Convert.ToUInt32(fd.Font.Size).ToString()
        End If
      End Using
    Catch
      MessageBox.Show(Err.Description)
    End Try
  End Sub

  '----------------------------------------------------------------------------------------------------
  Private Sub tsmVersionInfornation_Click(sender As System.Object, e As System.EventArgs) Handles tsmVersionInfornation.Click
    '
    ' バージョン情報
    '
    Try
      frmVersion.Show()
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
  End Sub

  '----------------------------------------------------------------------------------------------------
  Private Sub btASCIIHankakuKana_MouseHover(sender As System.Object, e As System.EventArgs) Handles btASCIIHankakuKana.MouseHover
    Try
      ' Hovering over the button moves keyboard focus to it.
      btASCIIHankakuKana.Focus()       'カーソルを先頭に
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
  End Sub

  '----------------------------------------------------------------------------------------------------
  Private Sub tb1_MouseHover(sender As System.Object, e As System.EventArgs) Handles tb1.MouseHover
  End Sub

  '----------------------------------------------------------------------------------------------------
  Private Sub btCharacterMJNumberUTF16_Save_Click(sender As System.Object, e As System.EventArgs) Handles btCharacterMJNumberUTF16_Save.Click
    '
    ' 文字 + MJ文字図形番号をファイルへUTF-16 LEで保存する。 (メイン画面)
    '
    Dim filename As String = String.Empty
    ' The text comes from tb3 on the Shift_JIS result form, the mixed character and MJ string
    ' built by the Shift_JIS conversions, and it is read before the dialog opens.
    Dim strText As String = frmShiftJISGaiji.tb3.Text   '文字 + MJ文字図形名の文字列	  'frmShiftJISGaijiのtb3を指す
    Try
      Using SaveFileDialog1 As New SaveFileDialog()
        'ダイアログボックスのタイトルを設定します。
        SaveFileDialog1.Title = "名前を付けて保存 (UTF-16 LE)"
        '評価時のファイルの種類
        SaveFileDialog1.Filter = "テキストファイル|*.txt"
        '
        ' ダイアログの表示
        '
        If (SaveFileDialog1.ShowDialog() = DialogResult.OK) Then
          '
          ' Unicodeファイル(UTF-16 LE)で保存する
          '
          filename = SaveFileDialog1.FileName
          Dim enc As Encoding = Encoding.Unicode
          Using sw As New System.IO.StreamWriter(filename, False, enc)
            sw.WriteLine(strText)
          End Using
          '
          ' ファイル名をラベルに表示
          '
          lbFullPath.Text = filename
          ' Only this variant confirms the save; the menu handler below writes the same text
          ' without a message.
          MessageBox.Show("ファイルを保存しました。", "文字 + MJ文字図形名の保存(UTF-16 LE)")
        End If
      End Using
    Catch
      MessageBox.Show(Err.Description)
    End Try
  End Sub

  '----------------------------------------------------------------------------------------------------
  Private Sub tsmCharacterMJNumberSave_UTF16LE_Click(sender As System.Object, e As System.EventArgs) Handles tsmCharacterMJNumberSave_UTF16LE.Click
    '
    ' 文字 + MJ文字図形番号をUTF-16 LEで保存する。
    '
    Dim filename As String = String.Empty
    ' Same source text box and encoding as the button handler above.
    Dim strText As String = frmShiftJISGaiji.tb3.Text   '文字 + MJ文字図形名の文字列
    Try
      Using SaveFileDialog1 As New SaveFileDialog()
        'ダイアログボックスのタイトルを設定します。
        SaveFileDialog1.Title = "名前を付けて保存 (UTF-16 LE)"
        '評価時のファイルの種類
        SaveFileDialog1.Filter = "テキストファイル|*.txt"
        '
        ' ダイアログの表示
        '
        If (SaveFileDialog1.ShowDialog() = DialogResult.OK) Then
          '
          ' Unicodeファイル(UTF-16 LE)で保存する
          '
          filename = SaveFileDialog1.FileName
          Dim enc As Encoding = Encoding.Unicode
          Using sw As New System.IO.StreamWriter(filename, False, enc)
            sw.WriteLine(strText)
          End Using
          '
          ' ファイル名をラベルに表示
          '
          lbFullPath.Text = filename
        End If
      End Using
    Catch
      MessageBox.Show(Err.Description)
    End Try
  End Sub

  '----------------------------------------------------------------------------------------------------
  Private Sub bt10To16_Click(sender As System.Object, e As System.EventArgs) Handles bt10To16.Click
    '
    '   2進数，10進数，16進数を行き来する
    '
    Try
      ' 61504 and 63996 are the decimal forms of the F040 and F9FC bounds used in the Shift_JIS
      ' conversions, so the message reads "F040 : F9FC".
      Dim gaijiStart As Integer = 61504        '10進数
      Dim gaijiEnd As Integer = 63996          '10進数

      ' Convert.ToString with base 16 returns lower-case digits, hence ToUpper.
      Dim hexStart As String = Convert.ToString(gaijiStart, 16).ToUpper     ' 2，10=>16進数，大文字に変換
      Dim hexEnd As String = Convert.ToString(gaijiEnd, 16).ToUpper         ' 2，10=>16進数，大文字に変換
      MessageBox.Show(hexStart & " : " & hexEnd)
    Catch
      MessageBox.Show(Err.Description)
    End Try
  End Sub

  '----------------------------------------------------------------------------------------------------
  Private Sub btUTF16LE_Click(sender As System.Object, e As System.EventArgs) Handles btUTF16LE.Click
    '
    ' Unicodeを正規化する。 (メイン画面)
    '
    Try
      Dim strSelect As String = tb1.Text
      ' Shows the Unicode result form whose tb2, tb3 and tb6 UnicodeGaiji2MJ fills.
      frmUnicodeGaiji.Show()
      UnicodeGaiji2MJ(strSelect)          'Unicodeテキストを正規化し、表示選択されたフォントで表示する。
    Catch
      MessageBox.Show(Err.Description)
    End Try
  End Sub

  '----------------------------------------------------------------------------------------------------
  Private Sub btUTF16LEGaiji_Click(sender As System.Object, e As System.EventArgs) Handles btUTF16LEGaiji.Click
    '
    ' Unicode外字を正規化する。(メイン画面)
    ' 
    Try
      Dim strSelect As String = tb1.Text
      frmUnicodeGaiji.Show()
      ' Same flow as the button above, but the text goes through UnicodeGaiji2MJGaiji.
      UnicodeGaiji2MJGaiji(strSelect)          'Unicodeテキストを正規化し、表示選択されたフォントで表示する。
    Catch
      MessageBox.Show(Err.Description)
    End Try
  End Sub

  '----------------------------------------------------------------------------------------------------
  Private Sub UnicodeGaiji2MJ(strS As String)
    '
    ' Unicode文字をMJ文字情報基盤の文字図形名で表示する。 (メイン画面)
    ' ・組み合わせ文字を重視し、組み合わせ文字を優先して、MJに正規化する。
    '   但し、[ U+2E80..U+2EFF CJK部首補助], [ U+2FF0..U+2FFF 表意文字記述文字], [ U+31C0..U+31EF CJKストローク], [   ] 組み合わせ文字がピタリとあった場合のみとする。他は、MJ正規化していない文字とする。
    ' ・NFCによる周波正規化は行わない。
    ' ・UTF-8による正規化を行わない。
    '   PDFに出力時などには、使うかも知れない。
    '
    Try
      ' Text elements are user-perceived characters, so a surrogate pair or a base character with
      ' combining marks counts as one element.
      Dim myEnumerator2 As System.Globalization.TextElementEnumerator = StringInfo.GetTextElementEnumerator(strS)
      Dim arrayLen As Integer = 0
      ' The enumerator is walked twice: this counting pass sizes the arrays, and a second pass
      ' after another Reset fills them.
      myEnumerator2.Reset()
      Do While myEnumerator2.MoveNext()
        arrayLen = arrayLen + 1             '文字数の取得
      Loop
      '
      ' 一文字ずつのUnicodeを配列に入れる。
      '
      ' The upper bound arrayLen leaves one spare slot beyond the counted elements.
      Dim arrayUCS(arrayLen) As String                                     'Unicode (TextElementToUCS)
      Dim arrayUnicode(arrayLen) As String                                 '組み合わせ文字をまとめたUnicode
      Dim arrayMJ(arrayLen) As String                                      'MJNumber           (MJNumberCheck)
      Dim arrayUCS6(arrayLen) As String                                    'MJ文字図形名       (UCSToString6)
      Dim arrayMoji(arrayLen) As String                                    'Unicode -> MJ文字図形名（ UnicodeGaiji -> MJnumber）

      Dim UnicodeAndMJ As String = ""                                    'Unicode文字列　（確認用）
      Dim UnicodeAndMJFonts As String = ""                               'Fontに表示のためのフォント名　(確認用)
      ' Rewind so the fill loop starts again from the first element.
      myEnumerator2.Reset()

      Dim i As Integer = 0
      Do While (myEnumerator2.MoveNext())
        Dim onestr As String = myEnumerator2.GetTextElement()
        ' Later steps parse any result of four characters or fewer as one hex code and test the
        ' first two or three characters of longer ones.
        arrayUCS(i) = TextElementToUCS(onestr)                          ' 1文字を、N文字の'16進数(uPppppppp)文字列にする。  
        i = i + 1
      Loop
      '
      ' 組み合わせ文字の場合のグループ化
      '
      Dim j As Integer = 0
      ' The bound Length - 2 equals arrayLen - 1, the index of the last filled element; j counts
      ' grouped entries and ends below arrayLen when pairs are merged.
      For i = 0 To arrayUCS.Length - 2
        If arrayUCS.Length > 1 Then
          Dim target As String = arrayUCS(i).Substring(0, 2)
          ' A five-digit code starting 2C, 2D or 2E lies in U+2C000–U+2EFFF, the only
          ' supplementary ideograph range this grouping considers.
          If (target = "2C" Or target = "2D" Or target = "2E") And arrayUCS(i).Length = 5 Then
            ' A following five-digit code starting E01 lies in U+E0100–U+E01FF, which holds the
            ' supplementary variation selectors; IsNot Nothing with AndAlso stops the test at the
            ' spare slot. For example, "2C123" followed by "E0100" becomes "2C123_E0100".
            If arrayUCS(i + 1) IsNot Nothing AndAlso (arrayUCS(i + 1).Substring(0, 3) = "E01" And arrayUCS(i + 1).Length = 5) Then
              arrayUnicode(j) = arrayUCS(i) & "_" & arrayUCS(i + 1)
              ' Advancing the For variable skips the selector so it is not emitted again as its
              ' own entry.
              i = i + 1
            Else
              arrayUnicode(j) = arrayUCS(i)
            End If
          Else
            arrayUnicode(j) = arrayUCS(i)
          End If
        Else
          arrayUnicode(j) = arrayUCS(i)
        End If
        j = j + 1
      Next
      '
      ' ***** 普通のUnicode文字 -> UnicodeGaijiからへのデータ --> MJ対比 => MJ文字図形名 *****
      '
      Dim UCSToString6Result As String = ""
      ' Second pass over the grouped entries builds two views of each, arrayMJ from MJNumberCheck
      ' and arrayUCS6 from UCSToString6; the classification loop below needs both.
      For i = 0 To j - 1
        UnicodeAndMJ = UnicodeAndMJ & arrayUnicode(i) & " "
        arrayMJ(i) = MJNumberCheck(arrayUnicode(i))                     'dicUCSの置き換えチェック -> (getUCS2MJNumber)
        UnicodeAndMJFonts = UnicodeAndMJFonts & arrayMJ(i) & " "
        arrayUCS6(i) = UCSToString6(arrayUnicode(i))                    'dicUCSだけチェック(続けてgetUCS文字に変更，16進数の文字列にも対応 )
        UCSToString6Result = UCSToString6Result & arrayUCS6(i)
      Next
      frmUnicodeGaiji.tb2.Text = UnicodeAndMJ                           'Unicode文字列　（確認用）
      ' U+E000–U+F8FF is the BMP Private Use Area; four-digit codes in it are resolved through
      ' UCS2MJNumber.
      Dim unicodeStart As Integer = &HE000
      Dim unicodeEND As Integer = &HF8FF
      Dim strMoji As String = ""                                        'frmUnicodeGaijiのtb3を指す
      '
      ' もし、Unicode外字ならば、MJ番号に変更する。
      '
      For i = 0 To j - 1
        ' Entries longer than four characters, meaning supplementary codes and grouped pairs, are
        ' never parsed as numbers; they become ❌ when MJNumberCheck gave MJ999999 and their
        ' UCSToString6 text otherwise.
        If arrayUnicode(i).Length > 4 Then
          If arrayMJ(i) = "MJ999999" Then         'システムに無い文字の場合は❌マークを表示
            arrayMoji(i) = "❌"
          Else
            arrayMoji(i) = arrayUCS6(i)
          End If
        Else
          ' Example: "E001" gives 57345, inside 57344–63743, so UCS2MJNumber decides; "3042" gives
          ' 12354, outside, so the MJ999999 check decides. Text that is not hex throws
          ' FormatException, which the Catch reports.
          Dim tgt As Integer = Convert.ToInt32(arrayUnicode(i), 16)
          If tgt >= unicodeStart And tgt <= unicodeEND Then
            ' Private-use codes go to UCS2MJNumber even when arrayMJ is MJ999999, so the ❌ marker
            ' never applies to them.
            arrayMoji(i) = UCS2MJNumber(arrayUnicode(i))
          ElseIf arrayMJ(i) = "MJ999999" Then     'システムに無い文字の場合は❌マークを表示
            arrayMoji(i) = "❌"
          Else
            arrayMoji(i) = arrayUCS6(i)
          End If
        End If
        strMoji = strMoji & arrayMoji(i)
      Next

      frmUnicodeGaiji.tb3.Text = strMoji                                'MJ番号設定番号をMJ文字図形名に変換
      ' This overwrites tb5, including the value a Shift_JIS button passed in;
      ' tsmResultSave_UTF16LE_Click saves this text.
      tb5.Text = MJMatchToUCSCharacter(strMoji)                         ' Unicode外字図形名,合成文字図形名に変換した文字列　を、IPAmj明朝フォントの文字列（UCS表現）に変換
      frmUnicodeGaiji.tb6.Text = Character2UCS(tb5.Text)                'キャラクター用表示変換 
    Catch
      ' A failure anywhere above stops the method early, so tb3, tb5 and tb6 can keep their
      ' previous contents.
      MessageBox.Show(Err.Description)
    End Try
  End Sub


End Class
