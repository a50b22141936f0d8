'******************************************************************************************
'＊各フォーム共通の状態と処理（ログ、ダンプ表示、CRC32、ヘッダー文字列、ファイル、プログレスバー）
'******************************************************************************************
Module 共通

    Public メイン_HDL As Form1              'メインフォーム
    Public LIST1 As ListView                'ログ
    Public オープンＳＷ As Integer           'ＰＩＣ３２ＵＳＢ装置をオープン中なら1
    Public CUSB_HANDLE As Integer           'DLL_USB_INITで取得したハンドル
    Public 書込中SW As Integer               'SRAM書込み中なら1
    ''' <summary>
    ''' Each read replaces it with an array of exactly the read size, and ダンプ表示2 and the save after
    ''' a read both take their bytes from here.
    ''' </summary>
    Public ReadData() As Byte               '読込んだデータ（読込んだサイズちょうど）
    Public WriteData() As Byte              'SRAMに書込むデータ

    ''' <summary>
    ''' Both tables are indexed by byte value, and ダンプ表示2 needs both filled by their init subs
    ''' first.
    ''' </summary>
    Private 表示１６進文字列(255) As String
    Private 表示文字列(255) As String
    ''' <summary>
    ''' The table is built once, when the module is first used, and every CRC計算 call shares it.
    ''' </summary>
    Private ReadOnly CRCテーブル As UInteger() = CRCテーブル作成()

    '******************************************************************************************
    '＊ログに1行追加して表示する
    '******************************************************************************************
    Public Sub LIST_MSG(ByVal MSG As String)
        LIST1.Items.Add(MSG)
        LIST1.EnsureVisible(LIST1.Items.Count - 1)
    End Sub

    '＊最後に追加した行の色
    Public Sub LIST_COLOR(ByVal 色 As Color)
        ' This colors the last item, so it must follow a LIST_MSG, and on an empty log the index
        ' -1 throws.
        LIST1.Items(LIST1.Items.Count - 1).ForeColor = 色
    End Sub

    '******************************************************************************************
    '＊ダンプ表示用のテーブル（各バイト値の16進2桁と表示文字）
    '******************************************************************************************
    Public Sub 表示１６進文字列テーブル初期設定()
        For i As Integer = 0 To 255
            表示１６進文字列(i) = i.ToString("X2")
        Next
    End Sub

    Public Sub 表示文字列テーブル初期設定()
        For i As Integer = 0 To 255
            ' Printable ASCII from &H20 to &H7E shows as itself, so &H24 shows as "$", and every
            ' other value shows as ".".
            If i >= &H20 And i <= &H7E Then
                表示文字列(i) = ChrW(i)
            Else
                表示文字列(i) = "."
            End If
        Next
    End Sub

    '******************************************************************************************
    '＊ReadDataのSTARTからSIZEバイトを、1行16バイトでログにダンプ表示する
    '******************************************************************************************
    Public Sub ダンプ表示2(ByVal START As Integer, ByVal SIZE As Integer)
        LIST1.BeginUpdate()
        ' Row labels are indexes into ReadData in 8 hex digits, not device addresses. SIZE &H20
        ' from START 0 gives rows 00000000 and 00000010, and SIZE 0 gives none.
        For 行 As Integer = START To START + SIZE - 1 Step 16
            Dim 数値 As String = ""
            Dim 文字 As String = ""
            For i As Integer = 行 To Math.Min(行 + 15, START + SIZE - 1)
                数値 &= 表示１６進文字列(ReadData(i)) & " "
                文字 &= 表示文字列(ReadData(i))
            Next
            ' PadRight(48) covers 16 entries of 3 characters each, so the text column lines up
            ' even on a short last row.
            LIST_MSG(行.ToString("X8") & " : " & 数値.PadRight(48) & ": " & 文字)
        Next
        LIST1.EndUpdate()
    End Sub

    '******************************************************************************************
    '＊CRC32（ZIP/PNGと同じ多項式）DATA(FIRST)～DATA(LAST)を16進8桁（大文字）で返す
    '******************************************************************************************
    Public Function CRC計算(ByVal DATA() As Byte, ByVal FIRST As Integer, ByVal LAST As Integer) As String
        ' This is a table-driven reflected CRC-32: start with all ones, fold each byte in through
        ' the table, and invert at the end. FIRST and LAST are both included, the ASCII bytes of
        ' "123456789" give "CBF43926", and LAST below FIRST gives "00000000".
        Dim CRC As UInteger = &HFFFFFFFFUI
        For i As Integer = FIRST To LAST
            CRC = CRCテーブル(CInt((CRC Xor DATA(i)) And &HFFUI)) Xor (CRC >> 8)
        Next
        Return (CRC Xor &HFFFFFFFFUI).ToString("X8")
    End Function

    Private Function CRCテーブル作成() As UInteger()
        Dim テーブル(255) As UInteger
        For i As Integer = 0 To 255
            Dim C As UInteger = CUInt(i)
            ' Each entry takes eight shifts, xoring in the reflected polynomial whenever the bit
            ' shifted out is 1, so entry 1 comes to &H77073096.
            For j As Integer = 1 To 8
                If (C And 1UI) = 1UI Then
                    C = &HEDB88320UI Xor (C >> 1)
                Else
                    C >>= 1
                End If
            Next
            テーブル(i) = C
        Next
        Return テーブル
    End Function

    '******************************************************************************************
    '＊DATA(OFFSET)からLENGTHバイトのシフトJIS文字列（後ろの空白とNULは除く）
    '******************************************************************************************
    Public Function JIS_WORD(ByVal DATA() As Byte, ByVal OFFSET As Integer, ByVal LENGTH As Integer) As String
        ' Code page 932 is Shift_JIS. Only trailing spaces and NULs are removed, so "TELEROBOXER"
        ' plus nine spaces gives "TELEROBOXER", while leading or inner spaces stay.
        Return System.Text.Encoding.GetEncoding(932).GetString(DATA, OFFSET, LENGTH).TrimEnd(" "c, ChrW(0))
    End Function

    '******************************************************************************************
    '＊ファイル保存（NAME：表示するファイル名、FILTER：ファイルの種類）
    '******************************************************************************************
    Public Sub ファイル保存(ByVal DATA() As Byte, ByVal NAME As String, ByVal FILTER As String)
        メイン_HDL.SaveFileDialog1.FileName = NAME
        メイン_HDL.SaveFileDialog1.Filter = FILTER
        ' On OK the file is written over any file of that name and its path is logged with a blank
        ' line after, while on Cancel nothing is written or logged. A write failure is not caught
        ' here.
        If メイン_HDL.SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            IO.File.WriteAllBytes(メイン_HDL.SaveFileDialog1.FileName, DATA)
            LIST_MSG("保存しました：" & メイン_HDL.SaveFileDialog1.FileName)
            LIST_MSG("")
        End If
    End Sub

    '******************************************************************************************
    '＊ファイルを開いてWriteDataに読込む（キャンセル、読めない時はFalse）
    '******************************************************************************************
    Public Function ファイルを開く(ByVal FILTER As String) As Boolean
        Using ダイアログ As New OpenFileDialog()
            ダイアログ.Filter = FILTER
            If ダイアログ.ShowDialog() <> DialogResult.OK Then
                Return False
            End If
            ' Cancel and a failed read both return False with WriteData unchanged, and a failed
            ' read is also logged in red. Using disposes the dialog on every return.
            Try
                WriteData = IO.File.ReadAllBytes(ダイアログ.FileName)
            Catch ex As Exception
                LIST_MSG(ex.Message)
                LIST_COLOR(Color.Red)
                Return False
            End Try
        End Using
        Return True
    End Function

    '******************************************************************************************
    '＊プログレスバー　1：範囲を設定して最初に置く　2：読込んだ所まで進める　3：読込終了で最初に戻す
    '******************************************************************************************
    Public Sub プログレスバー設定1(ByVal MIN As Integer, ByVal MAX As Integer)
        メイン_HDL.ProgressBar1.Minimum = MIN
        メイン_HDL.ProgressBar1.Maximum = MAX
        メイン_HDL.ProgressBar1.Value = MIN
    End Sub

    ''' <summary>
    ''' VALUE must lie between Minimum and Maximum or the ProgressBar throws. Refresh repaints the
    ''' bar while the transfer loop keeps the UI thread busy.
    ''' </summary>
    Public Sub プログレスバー設定2(ByVal VALUE As Integer)
        メイン_HDL.ProgressBar1.Value = VALUE
        メイン_HDL.ProgressBar1.Refresh()
    End Sub

    Public Sub プログレスバー設定3()
        メイン_HDL.ProgressBar1.Value = メイン_HDL.ProgressBar1.Minimum
    End Sub

End Module
