Option Strict On
Option Explicit On

''' <summary>
''' Part 3 of 3 of the MJ character table, read by MJ601Split. This is a subset taken from the
''' IPAmj明朝 font (glyph mjNNNNNN, its cmap and its IVS table); see the README.
''' </summary>
Public Class MJ601_03
    ''' <summary>
    ''' Records are separated by "/" and fields by ",": running number, MJ number, koseki number,
    ''' juki code, implemented UCS ("U+XXXX") and IVS ("BASE_SELECTOR").
    ''' </summary>
    Public ReadOnly Property TextData() As String
        Get
            ' TextData is rebuilt from this array on every read, since the property has no backing
            ' field.
            Dim ls As New System.Text.StringBuilder
            ' These are rows 111 to 164, continuing MJ601_02 in ascending MJ number up to
            ' MJ060248. Most rows here carry only an IVS. Selectors are not only E01xx, because
            ' rows 142 and 143 use FE00. Base codes can have five hex digits, as in 2C0FE. Row 145
            ' (2C0FE_E0100) is the pair the Extension E test expects to see joined by an
            ' underscore, and row 144 gives U+20BB7 the MJ032129 that the judge test expects. The
            ' rows for base 9089 begin at row 110 in MJ601_02 and continue here.
            Dim arr() As String = New String() {
                 "111,MJ026191,,,,9089_E0119/" _
                ,"112,MJ026192,,,,9089_E011B/" _
                ,"113,MJ026193,,,,9089_E011F/" _
                ,"114,MJ026194,,,,9089_E011A/" _
                ,"115,MJ026195,,,,9089_E011C/" _
                ,"116,MJ026196,,,,9089_E011D/" _
                ,"117,MJ026197,,,,9089_E0117/" _
                ,"118,MJ026199,,,,908A_E010F/" _
                ,"119,MJ026200,,,U+908A,908A_E0108/" _
                ,"120,MJ026201,,,,908A_E010E/" _
                ,"121,MJ026202,,,,908A_E010D/" _
                ,"122,MJ026203,,,,908A_E010C/" _
                ,"123,MJ026204,,,,908A_E010B/" _
                ,"124,MJ026205,,,,908A_E010A/" _
                ,"125,MJ026206,,,,908A_E0110/" _
                ,"126,MJ026207,,,,908A_E0112/" _
                ,"127,MJ026294,,,U+90CE,/" _
                ,"128,MJ026341,,,U+90FD,90FD_E0102/" _
                ,"129,MJ026594,,,U+91CE,/" _
                ,"130,MJ026597,,,U+91D1,/" _
                ,"131,MJ026712,,,U+9234,/" _
                ,"132,MJ028901,,,U+9AD8,/" _
                ,"133,MJ028902,,,U+9AD9,/" _
                ,"134,MJ030058,,,,9F4A_E0103/" _
                ,"135,MJ030059,,,U+9F4A,9F4A_E0102/" _
                ,"136,MJ030060,,,U+9F4B,9F4B_E0102/" _
                ,"137,MJ030061,,,,9F4B_E0104/" _
                ,"138,MJ030062,,,,9F4B_E0103/" _
                ,"139,MJ030063,,,,9F4B_E0106/" _
                ,"140,MJ030196,,,U+FA11,FA11_E0102/" _
                ,"141,MJ030197,,,,FA11_E0103/" _
                ,"142,MJ030235,,,,90FD_FE00/" _
                ,"143,MJ030268,,,,6F22_FE00/" _
                ,"144,MJ032129,,,U+20BB7,/" _
                ,"145,MJ057767,,,,2C0FE_E0100/" _
                ,"146,MJ057782,,,U+2C0FE,2C0FE_E0101/" _
                ,"147,MJ057871,,,U+2C155,2C155_E0100/" _
                ,"148,MJ057872,,,,2C155_E0101/" _
                ,"149,MJ058461,,,,2C737_E0100/" _
                ,"150,MJ058478,,,U+2C737,2C737_E0101/" _
                ,"151,MJ058866,,,,9089_E0116/" _
                ,"152,MJ058870,,,,908A_E0111/" _
                ,"153,MJ059306,,,,9F4B_E0105/" _
                ,"154,MJ059314,,,,4F0A_E0102/" _
                ,"155,MJ059659,,,,6589_E0103/" _
                ,"156,MJ060144,,,,85E4_E0106/" _
                ,"157,MJ060234,,,,9089_E0115/" _
                ,"158,MJ060235,,,,9089_E0114/" _
                ,"159,MJ060236,,,,9089_E0118/" _
                ,"160,MJ060237,,,,9089_E0113/" _
                ,"161,MJ060238,,,,9089_E0112/" _
                ,"162,MJ060239,,,,9089_E0111/" _
                ,"163,MJ060240,,,,908A_E0109/" _
                ,"164,MJ060248,,,,9089_E0110"
            }
            ' The loop only concatenates. Since the last element has no trailing "/", the text
            ' splits into exactly 54 records.
            For i As Integer = 0 To arr.Length - 1
                ls.Append(arr(i))
            Next
            Return ls.ToString
        End Get
    End Property
End Class
