'******************************************************************************************
'＊カメレオン（PIC32 USB 装置）への要求と、ROM・SRAMの読み書き
'＊要求は1つずつDLL_USB_WRITEで送る。先頭の1バイトが要求の種類
'＊  &H01：初期設定 &H02：入出力ポート &H03：制御ポート &H04：アドレス &H05：コマンド &H06：データ
'******************************************************************************************
Module カメレオン

    ''' <summary>
    ''' Each request goes out as one packet: the request byte, then the first COUNT bytes of DATA.
    ''' DATA must hold at least COUNT bytes or Array.Copy throws, and with COUNT 0 the packet is the
    ''' request byte alone.
    ''' </summary>
    Private Sub 要求送信(ByVal 要求 As Byte, ByVal DATA() As Byte, ByVal COUNT As Integer)
        Dim PACKET(COUNT) As Byte
        PACKET(0) = 要求
        Array.Copy(DATA, 0, PACKET, 1, COUNT)
        DLL_USB_WRITE(CUSB_HANDLE, PACKET, COUNT + 1)
    End Sub

    Public Sub カメレオン初期設定()
        要求送信(&H1, New Byte() {}, 0)
    End Sub

    Public Sub カメレオン入出力ポート設定(ByVal DATA As Integer)
        要求送信(&H2, New Byte() {DATA}, 1)
    End Sub

    Public Sub カメレオン制御ポート設定(ByVal DATA As Integer)
        要求送信(&H3, New Byte() {DATA}, 1)
    End Sub

    ''' <summary>
    ''' BitConverter gives the four bytes in the machine's byte order, little-endian on usual PCs,
    ''' so word address &amp;H800 goes as 00 08 00 00. PIC32USB reads it back with
    ''' BitConverter.ToInt32 from the byte after the request byte.
    ''' </summary>
    Public Sub アドレス設定(ByVal ADDR As Integer)
        要求送信(&H4, BitConverter.GetBytes(ADDR), 4)
    End Sub

    ''' <summary>
    ''' Only the first COUNT bytes of CMD go out, so the 65-byte buffer in ROM吸い出し.Button2 still
    ''' sends 8.
    ''' </summary>
    Public Sub カメレオンコマンド書込(ByVal CMD() As Byte, ByVal COUNT As Integer)
        要求送信(&H5, CMD, COUNT)
    End Sub

    ''' <summary>
    ''' No request byte is sent. The bytes come from the answer to the last command, so a read must
    ''' follow its command, and in PIC32USB successive reads take successive parts of that answer.
    ''' </summary>
    Public Sub カメレオンデータ読取(ByVal BUF() As Byte, ByVal COUNT As Integer)
        DLL_USB_READ(CUSB_HANDLE, BUF, COUNT)
    End Sub

    '＊データポートを入力に戻す
    Public Sub ポート入力()
        カメレオン入出力ポート設定(&HF1)
    End Sub

    '******************************************************************************************
    '＊8バイトのコマンド（ROM吸い出し.Button2と同じ形）をアドレス設定の後に送る
    '＊サブコマンド &H60：ROM読込（上下 0：偶数バイト 1：奇数バイト） &H61：SRAM読込 &H62：SRAM書込
    '******************************************************************************************
    Private Sub コマンド送信(ByVal サブコマンド As Byte, ByVal ADDR As Integer, ByVal COUNT As Integer, ByVal 上下 As Byte)
        ' The address request goes before every command because PIC32USB takes the address only
        ' from that request and ignores the address bytes inside the command.
        Dim CMD(0 To 7) As Byte
        アドレス設定(ADDR)
        CMD(0) = サブコマンド
        ' COUNT is packed as 6 + 8 + 8 bits, so it must stay below &H400000. A 64 Kbyte ROM block
        ' is COUNT &H8000, which goes as 00, 00, 02.
        CMD(1) = COUNT And &H3F
        CMD(2) = (COUNT >> 6) And &HFF
        CMD(3) = (COUNT >> 14) And &HFF
        CMD(4) = (ADDR >> 8) And &HFF
        CMD(5) = 上下
        CMD(6) = (ADDR >> 24) And &HFF
        CMD(7) = (ADDR >> 16) And &HFF
        カメレオンコマンド書込(CMD, 8)
    End Sub

    '＊SIZEバイトをBLOCKバイトずつ転送（OFFSET, 長さ）し、PROGRESSならプログレスバーを進める
    Private Sub ブロック転送(ByVal SIZE As Integer, ByVal BLOCK As Integer, ByVal PROGRESS As Boolean, ByVal 転送 As Action(Of Integer, Integer))
        If PROGRESS Then プログレスバー設定1(0, SIZE - 1)
        カメレオン入出力ポート設定(&HDE)
        カメレオン制御ポート設定(&HF9)
        For OFFSET As Integer = 0 To SIZE - 1 Step BLOCK
            ' Only the last block can be short. SIZE &H1800 with BLOCK &H1000 gives blocks at 0
            ' (&H1000 bytes) and &H1000 (&H800 bytes), and the bar goes to &H0FFF, then to &H17FF,
            ' its Maximum.
            Dim 長さ As Integer = Math.Min(BLOCK, SIZE - OFFSET)
            転送(OFFSET, 長さ)
            If PROGRESS Then プログレスバー設定2(OFFSET + 長さ - 1)
        Next
        If PROGRESS Then プログレスバー設定3()
    End Sub

    '******************************************************************************************
    '＊ROM読込　ADDR（バイトアドレス）からSIZEバイトをReadDataに読込む
    '＊1コマンドで読む量は設定のROM吸い出し速度による（低速ほど少ない）
    '******************************************************************************************
    Public Sub VB_ROM_READ(ByVal SIZE As Integer, ByVal ADDR As Integer, ByVal PROGRESS As Boolean)
        ' ROM低速 is tested before ROM高速 and wins if both are set, and any other setting gets
        ' &H10000. For an 8 Mbit (&H100000-byte) ROM that means 256, 4 or 16 blocks.
        Dim BLOCK As Integer
        If My.Settings.ROM低速 Then
            BLOCK = &H1000
        ElseIf My.Settings.ROM高速 Then
            BLOCK = &H40000
        Else
            BLOCK = &H10000
        End If

        ReDim ReadData(SIZE - 1)
        ブロック転送(SIZE, BLOCK, PROGRESS,
            Sub(OFFSET, 長さ)
                ' The device counts in 2-byte words, so an odd 長さ leaves the block's last byte
                ' unread at 0. The start word is the byte address halved: ADDR 0 with OFFSET
                ' &H10000 reads from word &H8000.
                Dim DATA_SIZE As Integer = 長さ \ 2
                Dim Temp_DATA1(DATA_SIZE - 1) As Byte
                Dim Temp_DATA2(DATA_SIZE - 1) As Byte
                コマンド送信(&H60, (ADDR + OFFSET) \ 2, DATA_SIZE, 0)      'ROMデータ上位
                カメレオンデータ読取(Temp_DATA1, DATA_SIZE)
                コマンド送信(&H60, (ADDR + OFFSET) \ 2, DATA_SIZE, 1)      'ROMデータ下位
                カメレオンデータ読取(Temp_DATA2, DATA_SIZE)
                ' Index 3 of the block at &H10000 fills ReadData(&H10006) from the first answer
                ' and ReadData(&H10007) from the second.
                For index As Integer = 0 To DATA_SIZE - 1
                    ReadData(OFFSET + index * 2) = Temp_DATA1(index)
                    ReadData(OFFSET + index * 2 + 1) = Temp_DATA2(index)
                Next
            End Sub)
    End Sub

    '******************************************************************************************
    '＊SRAM読込　SIZEバイトをReadDataに読込む
    '******************************************************************************************
    Public Sub VB_SRAM_READ(ByVal SIZE As Integer, ByVal PROGRESS As Boolean)
        ' SRAM addresses and counts are in bytes, so OFFSET goes unchanged as the address, and 8
        ' Kbyte (&H2000) takes 8 commands of &H400.
        ReDim ReadData(SIZE - 1)
        ブロック転送(SIZE, &H400, PROGRESS,
            Sub(OFFSET, 長さ)
                Dim BUF(長さ - 1) As Byte
                コマンド送信(&H61, OFFSET, 長さ, 0)
                カメレオンデータ読取(BUF, 長さ)
                Array.Copy(BUF, 0, ReadData, OFFSET, 長さ)
            End Sub)
    End Sub

    '******************************************************************************************
    '＊SRAM書込　WriteData(0)～WriteData(SIZE - 1)をSRAMに書込む（書込中SWは書込み中1）
    '******************************************************************************************
    Public Sub VB_SRAM_WRITE(ByVal SIZE As Integer, ByVal PROGRESS As Boolean)
        書込中SW = 1
        ブロック転送(SIZE, &H400, PROGRESS,
            Sub(OFFSET, 長さ)
                ' WriteData must hold at least SIZE bytes. The write command must come before the
                ' data request because PIC32USB takes the data's length from that command and its
                ' address from the request before it.
                Dim BUF(長さ - 1) As Byte
                Array.Copy(WriteData, OFFSET, BUF, 0, 長さ)
                コマンド送信(&H62, OFFSET, 長さ, 0)
                要求送信(&H6, BUF, 長さ)
            End Sub)
        書込中SW = 0
    End Sub

End Module
