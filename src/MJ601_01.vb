Option Strict On
Option Explicit On

''' <summary>
''' Part 1 of 3 of the MJ character table, read by MJ601Split. This is a subset taken from the
''' IPAmj明朝 font (glyph mjNNNNNN, its cmap and its IVS table); see the README.
''' </summary>
Public Class MJ601_01
    ''' <summary>
    ''' Records are separated by "/" and fields by ",": running number, MJ number, koseki number,
    ''' juki code, implemented UCS ("U+XXXX") and IVS ("BASE_SELECTOR").
    ''' </summary>
    Public ReadOnly Property TextData() As String
        Get
            ' TextData keeps no backing field, so each read creates a new builder and rebuilds the
            ' whole string from the array below.
            Dim ls As New System.Text.StringBuilder
            ' Each element is one record that ends in "/", except the last one, so the text has no
            ' trailing separator and splitting it on "/" gives exactly 55 records. Splitting a
            ' record on "," always gives six fields. For example,
            ' "14,MJ006569,,,U+4F0A,4F0A_E0101" gives 14, MJ006569, two empty fields, U+4F0A and
            ' 4F0A_E0101. The koseki and juki fields are empty in every row here. A row may carry
            ' only an IVS, as row 16 does with 4F4F_E0103; it shares its base with a neighbouring
            ' row that holds the UCS. Rows run in ascending MJ number.
            Dim arr() As String = New String() {
                 "1,MJ000001,,,U+3005,/" _
                ,"2,MJ000002,,,U+3006,/" _
                ,"3,MJ000003,,,U+303B,/" _
                ,"4,MJ000006,,,U+3402,/" _
                ,"5,MJ000009,,,U+3405,/" _
                ,"6,MJ006294,,,U+4E00,/" _
                ,"7,MJ006305,,,U+4E09,/" _
                ,"8,MJ006306,,,U+4E0A,/" _
                ,"9,MJ006307,,,U+4E0B,/" _
                ,"10,MJ006347,,,U+4E2D,/" _
                ,"11,MJ006437,,,U+4E8C,/" _
                ,"12,MJ006445,,,U+4E95,/" _
                ,"13,MJ006475,,,U+4EAC,/" _
                ,"14,MJ006569,,,U+4F0A,4F0A_E0101/" _
                ,"15,MJ006632,,,U+4F4F,4F4F_E0102/" _
                ,"16,MJ006633,,,,4F4F_E0103/" _
                ,"17,MJ006634,,,U+4F50,/" _
                ,"18,MJ007531,,,,524D_E0103/" _
                ,"19,MJ007532,,,U+524D,524D_E0102/" _
                ,"20,MJ007628,,,U+52A0,/" _
                ,"21,MJ007780,,,U+5317,5317_E0101/" _
                ,"22,MJ007781,,,,5317_E0102/" _
                ,"23,MJ007819,,,U+533A,/" _
                ,"24,MJ007856,,,U+5357,/" _
                ,"25,MJ007940,,,U+539F,/" _
                ,"26,MJ008023,,,U+53E3,/" _
                ,"27,MJ008064,,,U+5409,/" _
                ,"28,MJ008068,,,U+540D,/" _
                ,"29,MJ008892,,,U+571F,/" _
                ,"30,MJ009115,,,U+57FA,/" _
                ,"31,MJ009169,,,U+5831,5831_E0101/" _
                ,"32,MJ009170,,,,5831_E0102/" _
                ,"33,MJ009412,,,U+5909,/" _
                ,"34,MJ009431,,,U+5916,5916_E0101/" _
                ,"35,MJ009432,,,,5916_E0102/" _
                ,"36,MJ009452,,,U+5927,/" _
                ,"37,MJ009455,,,U+592A,/" _
                ,"38,MJ010051,,,U+5B50,/" _
                ,"39,MJ010057,,,U+5B57,/" _
                ,"40,MJ010284,,,U+5C0F,/" _
                ,"41,MJ010392,,,U+5C71,/" _
                ,"42,MJ010516,,,U+5CF6,/" _
                ,"43,MJ010541,,,U+5D0E,/" _
                ,"44,MJ010673,,,U+5D8B,/" _
                ,"45,MJ010763,,,U+5DDD,/" _
                ,"46,MJ010807,,,U+5E02,/" _
                ,"47,MJ010987,,,U+5E9C,/" _
                ,"48,MJ011647,,,,60C5_E0103/" _
                ,"49,MJ011648,,,U+60C5,60C5_E0102/" _
                ,"50,MJ012119,,,,6240_E0103/" _
                ,"51,MJ012120,,,U+6240,6240_E0102/" _
                ,"52,MJ012551,,,U+63DB,/" _
                ,"53,MJ013040,,,U+6587,6587_E0102/" _
                ,"54,MJ013041,,,,6587_E0103/" _
                ,"55,MJ013044,,,U+6589,6589_E0102"
            }
            ' Appending in index order keeps the records in running-number order. The loop adds no
            ' separators of its own, because each element already ends with its "/".
            For i As Integer = 0 To arr.Length - 1
                ls.Append(arr(i))
            Next
            Return ls.ToString
        End Get
    End Property
End Class
