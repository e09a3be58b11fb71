Option Strict On
Option Explicit On

''' <summary>
''' Part 2 of 3 of the MJ character table, read by MJ601Split. This is a subset taken from the
''' IPAmj明朝 font (glyph mjNNNNNN, its cmap and its IVS table); see the README.
''' </summary>
Public Class MJ601_02
    ''' <summary>
    ''' Records are separated by "/" and fields by ",": running number, MJ number, koseki number,
    ''' juki code, implemented UCS ("U+XXXX") and IVS ("BASE_SELECTOR").
    ''' </summary>
    Public ReadOnly Property TextData() As String
        Get
            ' A new builder is made on every read, so each access to TextData puts the text
            ' together again and the class holds no state.
            Dim ls As New System.Text.StringBuilder
            ' These are rows 56 to 110 in ascending MJ number, following MJ601_01's last row 55.
            ' The last element has no trailing "/", so splitting gives 55 records with no empty
            ' tail. A base code can own several rows. For example, 845B has seven rows, 91 to 97,
            ' and only row 92 has a UCS field; InputTests expects 845B to judge as that row's
            ' MJ022336 and 845B_E0102 as row 91's MJ022335. Row 110 pairs MJ026190 with U+9089,
            ' the 邉 the gaiji tests expect.
            Dim arr() As String = New String() {
                 "56,MJ013049,,,,658E_E0102/" _
                ,"57,MJ013050,,,U+658E,658E_E0103/" _
                ,"58,MJ013151,,,U+65E5,65E5_E0101/" _
                ,"59,MJ013152,,,,65E5_E0102/" _
                ,"60,MJ013519,,,,6708_E0103/" _
                ,"61,MJ013520,,,U+6708,6708_E0102/" _
                ,"62,MJ013576,,,U+6728,/" _
                ,"63,MJ013579,,,U+672C,/" _
                ,"64,MJ013614,,,U+6751,/" _
                ,"65,MJ013654,,,U+6771,/" _
                ,"66,MJ013700,,,U+6797,/" _
                ,"67,MJ014081,,,U+68EE,/" _
                ,"68,MJ015004,,,U+6C0F,/" _
                ,"69,MJ015035,,,U+6C34,/" _
                ,"70,MJ015162,,,U+6CA2,/" _
                ,"71,MJ015342,,,U+6D5C,/" _
                ,"72,MJ015547,,,U+6E21,/" _
                ,"73,MJ015841,,,U+6F22,6F22_E0102/" _
                ,"74,MJ015842,,,,6F22_E0107/" _
                ,"75,MJ016002,,,U+6FA4,6FA4_E0101/" _
                ,"76,MJ016003,,,,6FA4_E0103/" _
                ,"77,MJ016004,,,,6FA4_E0102/" _
                ,"78,MJ016101,,,U+6FF1,6FF1_E0101/" _
                ,"79,MJ016102,,,,6FF1_E0103/" _
                ,"80,MJ016103,,,,6FF1_E0102/" _
                ,"81,MJ016260,,,U+706B,/" _
                ,"82,MJ017636,,,U+7530,/" _
                ,"83,MJ017645,,,U+753A,/" _
                ,"84,MJ018105,,,U+76E4,/" _
                ,"85,MJ018151,,,U+770C,/" _
                ,"86,MJ018412,,,U+77F3,/" _
                ,"87,MJ021591,,,U+82B1,82B1_E0102/" _
                ,"88,MJ021592,,,,82B1_E0103/" _
                ,"89,MJ021593,,,,82B1_E0104/" _
                ,"90,MJ021594,,,,82B1_E0106/" _
                ,"91,MJ022335,,,,845B_E0102/" _
                ,"92,MJ022336,,,U+845B,845B_E0103/" _
                ,"93,MJ022337,,,,845B_E0107/" _
                ,"94,MJ022338,,,,845B_E0106/" _
                ,"95,MJ022339,,,,845B_E0108/" _
                ,"96,MJ022340,,,,845B_E0104/" _
                ,"97,MJ022341,,,,845B_E0105/" _
                ,"98,MJ023079,,,U+85E4,85E4_E0102/" _
                ,"99,MJ023080,,,,85E4_E0103/" _
                ,"100,MJ023081,,,,85E4_E0104/" _
                ,"101,MJ023082,,,,85E4_E0105/" _
                ,"102,MJ024196,,,U+897F,897F_E0101/" _
                ,"103,MJ024197,,,,897F_E0102/" _
                ,"104,MJ025758,,,U+8FBA,8FBA_E0101/" _
                ,"105,MJ025759,,,,8FBA_E0102/" _
                ,"106,MJ025760,,,,8FBB_E0102/" _
                ,"107,MJ025761,,,U+8FBB,8FBB_E0103/" _
                ,"108,MJ026058,,,U+9053,9053_E0102/" _
                ,"109,MJ026059,,,,9053_E0103/" _
                ,"110,MJ026190,,,U+9089,9089_E010F"
            }
            ' Elements are appended unchanged and in order. The "/" inside each element is the
            ' only record separator in the result.
            For i As Integer = 0 To arr.Length - 1
                ls.Append(arr(i))
            Next
            Return ls.ToString
        End Get
    End Property
End Class
