''' <summary>
''' The 5x7 dot-matrix font drawn by PreviewImageCreator. Each glyph is 6 columns wide: 5 lit
''' columns followed by 1 blank spacing column. In a column byte, bit i lights row i, with row 0
''' at the top; bit 7 is never set.
''' </summary>
''' <remarks>
''' Covers printable ASCII plus the characters offered by SpecialCharactersForm (the
''' Windows-1252 extras and a few Greek and math signs). Any other character draws as '?'.
''' </remarks>
Friend NotInheritable Class FontTable

    ''' <summary>
    ''' Number of lit columns per glyph. Column index 5 is always the blank spacing column.
    ''' </summary>
    Private Const GlyphWidth As Integer = 5

    Private Shared ReadOnly m_Glyphs As New Dictionary(Of Char, Byte())

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Returns column l_Index (0 to 5) of l_Char. Bit i of the result lights row i, row 0 being
    ''' the top row. Column 5, and any index outside 0 to 5, is blank.
    ''' </summary>
    Public Shared Function Column(ByVal l_Char As Char, ByVal l_Index As Integer) As Byte
        If l_Index < 0 OrElse l_Index >= GlyphWidth Then
            Return 0
        End If
        Dim l_Glyph As Byte() = Nothing
        If Not m_Glyphs.TryGetValue(l_Char, l_Glyph) Then
            l_Glyph = m_Glyphs("?"c)
        End If
        Return l_Glyph(l_Index)
    End Function

    ''' <summary>
    ''' Stores one glyph given as 5 two-digit hex column bytes separated by spaces, left column
    ''' first.
    ''' </summary>
    Private Shared Sub Add(ByVal l_Char As Char, ByVal l_Columns As String)
        Dim l_Parts As String() = l_Columns.Split(" "c)
        Dim l_Glyph(GlyphWidth - 1) As Byte
        For i As Integer = 0 To GlyphWidth - 1
            l_Glyph(i) = Convert.ToByte(l_Parts(i), 16)
        Next
        m_Glyphs.Add(l_Char, l_Glyph)
    End Sub

    ''' <summary>
    ''' Fills the table once. To fit 7 rows, most accented capitals are a 5-row letter under
    ''' a 2-row accent (or under a 1-row diaeresis and a blank row).
    ''' </summary>
    Shared Sub New()
        Add(" "c,          "00 00 00 00 00")
        Add("!"c,          "00 00 5F 00 00")
        Add(""""c,         "00 07 00 07 00")
        Add("#"c,          "14 7F 14 7F 14")
        Add("$"c,          "24 2A 7F 2A 12")
        Add("%"c,          "23 13 08 64 62")
        Add("&"c,          "36 49 55 22 50")
        Add("'"c,          "00 04 03 00 00")
        Add("("c,          "00 1C 22 41 00")
        Add(")"c,          "00 41 22 1C 00")
        Add("*"c,          "14 08 3E 08 14")
        Add("+"c,          "08 08 3E 08 08")
        Add(","c,          "00 50 30 00 00")
        Add("-"c,          "08 08 08 08 08")
        Add("."c,          "00 60 60 00 00")
        Add("/"c,          "20 10 08 04 02")
        Add("0"c,          "3E 51 49 45 3E")
        Add("1"c,          "00 42 7F 40 00")
        Add("2"c,          "42 61 51 49 46")
        Add("3"c,          "21 41 45 4B 31")
        Add("4"c,          "18 14 12 7F 10")
        Add("5"c,          "27 45 45 45 39")
        Add("6"c,          "3C 4A 49 49 30")
        Add("7"c,          "01 71 09 05 03")
        Add("8"c,          "36 49 49 49 36")
        Add("9"c,          "06 49 49 29 1E")
        Add(":"c,          "00 36 36 00 00")
        Add(";"c,          "00 56 36 00 00")
        Add("<"c,          "08 14 22 41 00")
        Add("="c,          "14 14 14 14 14")
        Add(">"c,          "00 41 22 14 08")
        Add("?"c,          "02 01 51 09 06")
        Add("@"c,          "32 49 79 41 3E")
        Add("A"c,          "7E 09 09 09 7E")
        Add("B"c,          "7F 49 49 49 36")
        Add("C"c,          "3E 41 41 41 22")
        Add("D"c,          "7F 41 41 22 1C")
        Add("E"c,          "7F 49 49 49 41")
        Add("F"c,          "7F 09 09 09 01")
        Add("G"c,          "3E 41 49 49 7A")
        Add("H"c,          "7F 08 08 08 7F")
        Add("I"c,          "00 41 7F 41 00")
        Add("J"c,          "20 40 41 3F 01")
        Add("K"c,          "7F 08 14 22 41")
        Add("L"c,          "7F 40 40 40 40")
        Add("M"c,          "7F 02 0C 02 7F")
        Add("N"c,          "7F 04 08 10 7F")
        Add("O"c,          "3E 41 41 41 3E")
        Add("P"c,          "7F 09 09 09 06")
        Add("Q"c,          "3E 41 51 21 5E")
        Add("R"c,          "7F 09 19 29 46")
        Add("S"c,          "46 49 49 49 31")
        Add("T"c,          "01 01 7F 01 01")
        Add("U"c,          "3F 40 40 40 3F")
        Add("V"c,          "1F 20 40 20 1F")
        Add("W"c,          "3F 40 38 40 3F")
        Add("X"c,          "63 14 08 14 63")
        Add("Y"c,          "03 04 78 04 03")
        Add("Z"c,          "61 51 49 45 43")
        Add("["c,          "00 7F 41 41 00")
        Add("\"c,          "02 04 08 10 20")
        Add("]"c,          "00 41 41 7F 00")
        Add("^"c,          "04 02 01 02 04")
        Add("_"c,          "40 40 40 40 40")
        Add("`"c,          "00 01 02 04 00")
        Add("a"c,          "20 54 54 54 78")
        Add("b"c,          "7F 48 44 44 38")
        Add("c"c,          "38 44 44 44 20")
        Add("d"c,          "38 44 44 48 7F")
        Add("e"c,          "38 54 54 54 18")
        Add("f"c,          "08 7E 09 01 02")
        Add("g"c,          "0C 52 52 52 3E")
        Add("h"c,          "7F 08 04 04 78")
        Add("i"c,          "00 44 7D 40 00")
        Add("j"c,          "20 40 44 3D 00")
        Add("k"c,          "7F 10 28 44 00")
        Add("l"c,          "00 41 7F 40 00")
        Add("m"c,          "7C 04 18 04 78")
        Add("n"c,          "7C 08 04 04 78")
        Add("o"c,          "38 44 44 44 38")
        Add("p"c,          "7E 12 12 12 0C")
        Add("q"c,          "0C 12 12 12 7E")
        Add("r"c,          "7C 08 04 04 08")
        Add("s"c,          "48 54 54 54 24")
        Add("t"c,          "04 3F 44 40 20")
        Add("u"c,          "3C 40 40 20 7C")
        Add("v"c,          "1C 20 40 20 1C")
        Add("w"c,          "3C 40 30 40 3C")
        Add("x"c,          "44 28 10 28 44")
        Add("y"c,          "0E 50 50 50 3E")
        Add("z"c,          "44 64 54 4C 44")
        Add("{"c,          "00 08 36 41 00")
        Add("|"c,          "00 00 7F 00 00")
        Add("}"c,          "00 41 36 08 00")
        Add("~"c,          "08 04 08 10 08")
        Add(ChrW(&H20AC),  "14 3E 55 55 41")  ' euro sign
        Add(ChrW(&H0192),  "40 44 3E 05 01")  ' f with hook
        Add(ChrW(&H2020),  "04 04 7F 04 04")  ' dagger
        Add(ChrW(&H2021),  "22 22 7F 22 22")  ' double dagger
        Add(ChrW(&H0160),  "48 55 56 55 24")  ' S caron
        Add(ChrW(&H2039),  "00 08 14 22 00")  ' single left angle quote
        Add(ChrW(&H203A),  "00 22 14 08 00")  ' single right angle quote
        Add(ChrW(&H0152),  "3E 41 7F 49 49")  ' OE ligature
        Add(ChrW(&H0178),  "04 09 70 09 04")  ' Y diaeresis
        Add(ChrW(&H00A1),  "00 00 7D 00 00")  ' inverted exclamation
        Add(ChrW(&H00A2),  "1C 22 7F 22 14")  ' cent
        Add(ChrW(&H00A3),  "48 7E 49 41 42")  ' pound
        Add(ChrW(&H00A5),  "15 16 7C 16 15")  ' yen
        Add(ChrW(&H00A6),  "00 00 77 00 00")  ' broken bar
        Add(ChrW(&H00A7),  "4A 55 55 55 29")  ' section
        Add(ChrW(&H00AB),  "08 14 2A 14 22")  ' left guillemet
        Add(ChrW(&H00AF),  "01 01 01 01 01")  ' macron
        Add(ChrW(&H00B0),  "02 05 05 02 00")  ' degree
        Add(ChrW(&H00B1),  "44 44 5F 44 44")  ' plus-minus
        Add(ChrW(&H00B5),  "7E 10 10 08 1E")  ' micro
        Add(ChrW(&H00B6),  "06 0F 7F 01 7F")  ' pilcrow
        Add(ChrW(&H00BB),  "22 14 2A 14 08")  ' right guillemet
        Add(ChrW(&H00BC),  "08 3A 2F 78 08")  ' one quarter
        Add(ChrW(&H00BD),  "08 1A 7F 48 08")  ' one half
        Add(ChrW(&H00BF),  "30 48 45 40 20")  ' inverted question
        Add(ChrW(&H00C0),  "78 15 16 14 78")  ' A grave
        Add(ChrW(&H00C1),  "78 14 16 15 78")  ' A acute
        Add(ChrW(&H00C2),  "78 16 15 16 78")  ' A circumflex
        Add(ChrW(&H00C3),  "7A 15 16 16 79")  ' A tilde
        Add(ChrW(&H00C4),  "78 15 14 15 78")  ' A diaeresis
        Add(ChrW(&H00C5),  "70 2A 25 2A 70")  ' A ring
        Add(ChrW(&H00C6),  "7E 09 7F 49 49")  ' AE ligature
        Add(ChrW(&H00C7),  "0E 51 71 11 0A")  ' C cedilla
        Add(ChrW(&H00C8),  "7C 55 56 54 44")  ' E grave
        Add(ChrW(&H00C9),  "7C 54 56 55 44")  ' E acute
        Add(ChrW(&H00CA),  "7C 56 55 56 44")  ' E circumflex
        Add(ChrW(&H00CB),  "7C 55 54 55 44")  ' E diaeresis
        Add(ChrW(&H00CC),  "00 45 7E 44 00")  ' I grave
        Add(ChrW(&H00CD),  "00 44 7E 45 00")  ' I acute
        Add(ChrW(&H00CE),  "00 46 7D 46 00")  ' I circumflex
        Add(ChrW(&H00CF),  "00 45 7C 45 00")  ' I diaeresis
        Add(ChrW(&H00D0),  "08 7F 49 41 3E")  ' Eth
        Add(ChrW(&H00D1),  "7E 09 12 22 7D")  ' N tilde
        Add(ChrW(&H00D2),  "38 45 46 44 38")  ' O grave
        Add(ChrW(&H00D3),  "38 44 46 45 38")  ' O acute
        Add(ChrW(&H00D4),  "38 46 45 46 38")  ' O circumflex
        Add(ChrW(&H00D5),  "3A 45 46 46 39")  ' O tilde
        Add(ChrW(&H00D6),  "38 45 44 45 38")  ' O diaeresis
        Add(ChrW(&H00D7),  "22 14 08 14 22")  ' multiplication
        Add(ChrW(&H00D8),  "5C 32 2A 26 1D")  ' O stroke
        Add(ChrW(&H00D9),  "3C 41 42 40 3C")  ' U grave
        Add(ChrW(&H00DA),  "3C 40 42 41 3C")  ' U acute
        Add(ChrW(&H00DB),  "3C 42 41 42 3C")  ' U circumflex
        Add(ChrW(&H00DC),  "3C 41 40 41 3C")  ' U diaeresis
        Add(ChrW(&H00DD),  "04 08 72 09 04")  ' Y acute
        Add(ChrW(&H00DE),  "7F 12 12 12 0C")  ' Thorn
        Add(ChrW(&H00F7),  "08 08 2A 08 08")  ' division
        Add(ChrW(&H03A3),  "63 55 49 41 41")  ' Sigma
        Add(ChrW(&H03A8),  "07 08 7F 08 07")  ' Psi
        Add(ChrW(&H03A9),  "4E 71 01 71 4E")  ' Omega
        Add(ChrW(&H03C0),  "04 7C 04 7C 04")  ' pi
        Add(ChrW(&H2122),  "71 11 27 11 71")  ' trade mark
    End Sub

End Class
