Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents tb1 As System.Windows.Forms.TextBox
    Friend WithEvents tb6 As System.Windows.Forms.TextBox
    Friend WithEvents btCSVTXTRead As System.Windows.Forms.Button
    Friend WithEvents btShiftJISCode4 As System.Windows.Forms.Button
    Friend WithEvents btMatch As System.Windows.Forms.Button
    Friend WithEvents btCharacter2Unicode As System.Windows.Forms.Button
    Friend WithEvents btFont As System.Windows.Forms.Button
    Friend WithEvents btFileOpenDialog As System.Windows.Forms.Button
    Friend WithEvents lbFullPath As System.Windows.Forms.Label
    Friend WithEvents lbFileName As System.Windows.Forms.Label
    Friend WithEvents btShiftJIS_Open As System.Windows.Forms.Button
    Friend WithEvents btUTF16_Save As System.Windows.Forms.Button
    Friend WithEvents tbShiftJISCode As System.Windows.Forms.TextBox
    Friend WithEvents btShiftJISCharacter As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btShiftJISGaiji2MJUCSChar As System.Windows.Forms.Button
    Friend WithEvents btShiftJISGaijiDictionalyOpen As System.Windows.Forms.Button
    Friend WithEvents btASCIIHankakuKana As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ファイルToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmResultSave_UTF16LE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 書式OToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmMeinTextBoxFont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ヘルプHToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmVersionInfornation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents tb5 As System.Windows.Forms.TextBox
    Friend WithEvents lbFont As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btCharacterMJNumberUTF16_Save As System.Windows.Forms.Button
    Friend WithEvents tsmCharacterMJNumberSave_UTF16LE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bt10To16 As System.Windows.Forms.Button
    Friend WithEvents btUTF16LE As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btUnicodeCharacter As System.Windows.Forms.Button
    Friend WithEvents tbUnicodeCode As System.Windows.Forms.TextBox
    Friend WithEvents tsmFileOpen_Unicode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btUTF16LEGaiji As System.Windows.Forms.Button
    Friend WithEvents btASCIIHankakuKanaGaiji As System.Windows.Forms.Button
    Friend WithEvents tsmSave_UTF16LE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cbMJGaiji As System.Windows.Forms.CheckBox
    Friend WithEvents btUTF16 As System.Windows.Forms.Button
    Friend WithEvents btShiftJIS As System.Windows.Forms.Button

End Class
