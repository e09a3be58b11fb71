' Designer-generated partial form class holding the form's controls, three arrays of character
' data for MJ codes, Unicode kana and Shift_JIS IBM extension characters, and two search flags;
' Dispose releases the component container before the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cbShiftJISGaiji As System.Windows.Forms.CheckBox
    Friend WithEvents btMJ999999Judge As System.Windows.Forms.Button
    Friend WithEvents btOnkaInput As System.Windows.Forms.Button
    Friend WithEvents tbOnka As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btMJMatchTest As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator

    ''' <summary>
    ''' Declared without bounds, so each of these arrays holds Nothing until an array is assigned.
    ''' </summary>
    Private arrayMJMap() As MJDataMap 'これがMJCodeデータ全文を収めた配列
    Private arrayHentaigana() As Hentaigana ' Unicode仮名データを含む配列
    Private arrayShift932Gaiji() As Shift932Gaiji ' Shift_JISのIBM拡張文字（外字）を含む配列

    ''' <summary>
    ''' Both flags start False, so neither gaiji search is on by default.
    ''' </summary>
    Private blMJGaiji As Boolean = False ' MJ外字を検索
    Private blShiftJISGaiji As Boolean = False ' Shift_JIS外字を検索

    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only when disposing is True and the container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form is disposed even if releasing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
