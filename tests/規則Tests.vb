Imports VB吸い出し2_PIC32

' The rules that the buttons rest on: CRC32, header text, and the cartridge database.
Public Class 規則Tests
    Inherits 画面

    <Fact>
    Public Sub CRC計算_範囲の両端を含む()
        Assert.Equal("CBF43926", CRC計算(Text.Encoding.ASCII.GetBytes("x123456789y"), 1, 9))
    End Sub

    <Fact>
    Public Sub JIS_WORD_シフトJISで後ろの空白とNULを除く()
        Dim DATA As Byte() = New Byte() {&HFF}.Concat(Text.Encoding.GetEncoding(932).GetBytes("VB テスト  ")).Concat(New Byte(1) {}).ToArray()
        Assert.Equal("VB テスト", JIS_WORD(DATA, 1, DATA.Length - 1))
    End Sub

    ' Every line has 8 fields and a hex byte in field 4 (a bad one would throw inside VB_DB), and is
    ' found by its own header title, code and byte, with its ROM and RAM sizes selected.
    <Fact>
    Public Sub VB_DB_各行のサイズ()
        Dim 行() As String = Global.VB吸い出し2_PIC32.My.Resources.VB_TITLE.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(29, 行.Length)
        For Each L As String In 行
            Dim 項目() As String = L.Split(","c)
            Assert.Equal(8, 項目.Length)
            F.VB_DB(項目(3), 項目(5), Convert.ToInt32(項目(4), 16))
            Assert.Equal(項目(2), F.VB_TITLE.Text)
            Assert.Equal(CInt(項目(6)), CInt(F.ComboBox_ROM_SIZE.Text.Split("M"c)(0)))
            Assert.Equal(If(項目(7) = "-", 1, If(項目(7) = "8", 2, 3)), F.ComboBox_RAM_SIZE_TYPE.SelectedIndex)
            Assert.Equal(If(項目(7) = "-", "-", 項目(7) * 8 & " Kbit"), F.VB_RAM_SIZE.Text)
        Next
    End Sub
End Class
