' Stand-in for the PIC32 USB board ("カメレオン") and its driver DLL, which are a device that is not
' here. It carries out the program's requests on a cartridge made of two files:
'   VB_CART_ROM   the ROM image (no variable, or no such file: no board is connected). It is the
'                 cartridge in the slot: a ROM read command answers from the file as it is now,
'                 reading it again when its write time has changed since it was last read, so a
'                 cartridge can be exchanged while connected; between commands the image stays in
'                 memory.
'   VB_CART_SRAM  the save RAM (created when first written; bytes never written read as &HFF)
' Every request is one packet whose first byte says what it is (see the constants below).
Public Module PIC32USB

    Private Const 要求_初期設定 As Byte = &H1
    Private Const 要求_入出力ポート As Byte = &H2
    Private Const 要求_制御ポート As Byte = &H3
    Private Const 要求_アドレス As Byte = &H4
    Private Const 要求_コマンド As Byte = &H5
    Private Const 要求_データ As Byte = &H6

    Private Const コマンド_ROM読込 As Byte = &H60
    Private Const コマンド_SRAM読込 As Byte = &H61
    Private Const コマンド_SRAM書込 As Byte = &H62

    Private ROMファイル As String
    Private ROM時刻 As Date
    Private ROM() As Byte
    Private SRAMファイル As String
    Private 入出力ポート As Byte
    Private 制御ポート As Byte
    Private アドレス As Integer
    Private 応答() As Byte = New Byte() {}
    Private 応答位置 As Integer
    Private 書込数 As Integer

    Public Function DLL_USB_INIT(ByRef HANDLE As Integer, ByVal FW() As Byte, ByVal DATA() As Byte) As Integer
        ROMファイル = Environment.GetEnvironmentVariable("VB_CART_ROM")
        If String.IsNullOrEmpty(ROMファイル) OrElse Not IO.File.Exists(ROMファイル) Then
            Return 1
        End If
        ROM読込()
        SRAMファイル = Environment.GetEnvironmentVariable("VB_CART_SRAM")
        HANDLE = 1
        Return 0
    End Function

    Public Function DLL_USB_CLOSE(ByVal HANDLE As Integer) As Integer
        ROM = Nothing
        Return 0
    End Function

    ' Sends one request packet of LENGTH bytes to the board.
    Public Function DLL_USB_WRITE(ByVal HANDLE As Integer, ByVal BUF() As Byte, ByVal LENGTH As Integer) As Integer
        Select Case BUF(0)
            Case 要求_初期設定
                入出力ポート = 0
                制御ポート = 0
                アドレス = 0
            Case 要求_入出力ポート
                入出力ポート = BUF(1)
            Case 要求_制御ポート
                制御ポート = BUF(1)
            Case 要求_アドレス
                アドレス = BitConverter.ToInt32(BUF, 1)
            Case 要求_コマンド
                コマンド実行(BUF)
            Case 要求_データ
                SRAM書込(BUF)
        End Select
        Return 0
    End Function

    ' Receives LENGTH bytes of what the last command answered.
    Public Function DLL_USB_READ(ByVal HANDLE As Integer, ByVal BUF() As Byte, ByVal LENGTH As Integer) As Integer
        Array.Copy(応答, 応答位置, BUF, 0, LENGTH)
        応答位置 += LENGTH
        Return 0
    End Function

    ' BUF(1 To 8) is the 8-byte command: sub-command, count in bits 0-5, 6-13, 14-21, and for the
    ' ROM the half of each word (0 = even byte, 1 = odd byte) in the sixth byte.
    Private Sub コマンド実行(ByVal BUF() As Byte)
        Dim COUNT As Integer = BUF(2) Or (CInt(BUF(3)) << 6) Or (CInt(BUF(4)) << 14)
        Dim i As Integer

        ReDim 応答(COUNT - 1)
        応答位置 = 0
        Select Case BUF(1)
            Case コマンド_ROM読込
                If IO.File.GetLastWriteTimeUtc(ROMファイル) <> ROM時刻 Then ROM読込()
                ' The address counts words; past the image's end it wraps as a cartridge does.
                For i = 0 To COUNT - 1
                    応答(i) = ROM(CInt(((CLng(アドレス) + i) * 2 + BUF(6)) Mod ROM.Length))
                Next
            Case コマンド_SRAM読込
                Dim SRAM() As Byte = SRAM内容(アドレス + COUNT)
                Array.Copy(SRAM, アドレス, 応答, 0, COUNT)
            Case コマンド_SRAM書込
                書込数 = COUNT
        End Select
    End Sub

    ' Reads the image of the cartridge now in the slot, and the write time of its file.
    Private Sub ROM読込()
        ROM時刻 = IO.File.GetLastWriteTimeUtc(ROMファイル)
        ROM = IO.File.ReadAllBytes(ROMファイル)
    End Sub

    ' Stores the data of the write command just sent at the address set, in the save RAM file.
    Private Sub SRAM書込(ByVal BUF() As Byte)
        If String.IsNullOrEmpty(SRAMファイル) Then Exit Sub
        Dim SRAM() As Byte = SRAM内容(アドレス + 書込数)
        Array.Copy(BUF, 1, SRAM, アドレス, 書込数)
        IO.File.WriteAllBytes(SRAMファイル, SRAM)
    End Sub

    ' The save RAM file's bytes, at least LENGTH of them, the missing ones &HFF.
    Private Function SRAM内容(ByVal LENGTH As Integer) As Byte()
        Dim 内容() As Byte = New Byte() {}
        If Not String.IsNullOrEmpty(SRAMファイル) AndAlso IO.File.Exists(SRAMファイル) Then
            内容 = IO.File.ReadAllBytes(SRAMファイル)
        End If
        Dim 長さ As Integer = 内容.Length
        If 長さ < LENGTH Then
            ReDim Preserve 内容(LENGTH - 1)
            For i As Integer = 長さ To LENGTH - 1
                内容(i) = &HFF
            Next
        End If
        Return 内容
    End Function

End Module
