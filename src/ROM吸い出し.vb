''' <summary>
''' Reads ROM data through the カメレオン port and command routines, taking the address and size as
''' hexadecimal text from text boxes. The line-by-line read sends two 8-byte commands that differ
''' only in CMD(5), reads each half into its own buffer, and interleaves them into ReadData before
''' the dump is shown. The first two buttons bracket their work with プログレスバー設定1 and プログレスバー設定3, and
''' the third passes ReadData to ファイル保存 after VB_ROM_READ.
''' </summary>
Public Class ROM吸い出し

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '--------------------------------------------------------------------------------
        '   ROM吸い出し 1データずつ
        '--------------------------------------------------------------------------------
        Dim SIZE As Integer
        Dim ADDR As Integer


        ' The text is read as hexadecimal, so "1000" gives 4096, and empty or non-hex text makes
        ' CInt throw.
        SIZE = CInt("&H" & TextBox_SIZE.Text)
        ADDR = CInt("&H" & TextBox_ADDR.Text)

        プログレスバー設定1(0, SIZE - 1)

        ダンプ表示2(0, SIZE)

        プログレスバー設定3()


    End Sub


    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        '--------------------------------------------------------------------------------
        '   ROM吸い出し 1行ずつ
        '--------------------------------------------------------------------------------
        Dim CMD(0 To 64) As Byte
        Dim SIZE As Integer
        Dim ADDR As Integer
        Dim DATA_SIZE As Integer
        Dim ADDR_SIZE As Integer
        Dim Temp_DATA1() As Byte
        Dim Temp_DATA2() As Byte
        Dim index As Integer

        SIZE = CInt("&H" & TextBox_SIZE.Text)
        ADDR = CInt("&H" & TextBox_ADDR.Text)

        ' Both values are halved with integer division, so SIZE &H1000 gives DATA_SIZE &H800. With
        ' an odd SIZE, only 2*DATA_SIZE bytes get filled and the last ReadData byte stays zero.
        DATA_SIZE = SIZE \ 2
        ADDR_SIZE = ADDR \ 2

        ReDim Temp_DATA1(DATA_SIZE - 1)
        ReDim Temp_DATA2(DATA_SIZE - 1)
        ' ReDim without Preserve gives a fresh zeroed buffer, so no bytes from an earlier read
        ' remain.
        ReDim ReadData(SIZE - 1)

        プログレスバー設定1(0, SIZE - 1)

        カメレオン入出力ポート設定(&HDE)
        カメレオン制御ポート設定(&HF9)
        アドレス設定(ADDR_SIZE)

        'ROM CMD
        CMD(0) = &H60           'サブコマンド (上:04MB, 下, ):    

        ' The word count is split into fields of 6, 8 and 8 bits, so DATA_SIZE &H800 gives
        ' CMD(1)=0, CMD(2)=&H20 and CMD(3)=0.
        CMD(1) = DATA_SIZE And &H3F
        CMD(2) = (DATA_SIZE >> 6) And &HFF
        CMD(3) = (DATA_SIZE >> 14) And &HFF

        ' Address bits 8-15 go in CMD(4), bits 16-23 in CMD(7) and bits 24-31 in CMD(6), while
        ' bits 0-7 are left out of CMD.
        CMD(4) = (ADDR_SIZE >> 8) And &HFF
        CMD(5) = &H0            'Fusion ROMデータ上位データ読込
        CMD(6) = (ADDR_SIZE >> 24) And &HFF
        CMD(7) = (ADDR_SIZE >> 16) And &HFF
        カメレオンコマンド書込(CMD, 8)
        System.Threading.Thread.Sleep(10)

        カメレオンデータ読取(Temp_DATA1, DATA_SIZE)

        アドレス設定(ADDR_SIZE)

        'ROM CMD
        CMD(0) = &H60           'サブコマンド (上:04MB, 下, ):    

        ' アドレス設定 is called again before this second command so that both halves start from the
        ' same ADDR_SIZE.
        CMD(1) = DATA_SIZE And &H3F
        CMD(2) = (DATA_SIZE >> 6) And &HFF
        CMD(3) = (DATA_SIZE >> 14) And &HFF

        CMD(4) = (ADDR_SIZE >> 8) And &HFF
        CMD(5) = &H1            'Fusion ROMデータ下位データリード
        CMD(6) = (ADDR_SIZE >> 24) And &HFF
        CMD(7) = (ADDR_SIZE >> 16) And &HFF
        カメレオンコマンド書込(CMD, 8)

        System.Threading.Thread.Sleep(10)
        カメレオンデータ読取(Temp_DATA2, DATA_SIZE)

        'データ自信作成
        For index = 0 To DATA_SIZE - 1
            ' The upper-half read fills the even bytes and the lower-half read fills the odd
            ' bytes, so index 3 lands in ReadData(6) and ReadData(7).
            ReadData(index * 2) = Temp_DATA1(index)
            ReadData(index * 2 + 1) = Temp_DATA2(index)
        Next


        ダンプ表示2(0, SIZE)

        プログレスバー設定3()


    End Sub


    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        Dim addr As Integer
        Dim size As Integer

        ' The left box (TextBox2) gives the address and the right one (TextBox1) the size, as in
        ' the top row.
        addr = CInt("&H" & TextBox2.Text)
        size = CInt("&H" & TextBox1.Text)

        VB_ROM_READ(size, addr, True)

        'NOTE:ファイル名用サブルーチン内で直接入力、ファイル形式選択
        ファイル保存(ReadData, "", "")

    End Sub

End Class
