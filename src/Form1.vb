''' <summary>
''' Drives a cartridge reader attached through a PIC32 USB device: it opens and closes the device,
''' reads a header block from the cartridge, looks that header up in a CSV resource, then dumps the
''' ROM and reads or writes the save RAM, checking each transfer by CRC32. The flow is connect, then
''' ROM info, then ROM dump or RAM read/write, with cartridge swap and disconnect returning the
''' buttons to earlier stages by enabling and disabling them. The shared flag オープンＳＷ keeps the USB
''' handle from being opened twice or closed twice. ReadData and WriteData carry the bytes between
''' the reader calls, the CRC calls and the file calls. 自動手動 and DB_CRC_STR carry a database match
''' from VB_DB into the dump and save steps.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Set to 1 only at the end of Form1_Load, and only when loading got past the duplicate-launch
    ''' check and threw no exception.
    ''' </summary>
    Private 初期設定完了 As Integer             '初期処理中に再度処理が入ってこない様にする為（OKなら"1"が入っている)
    ''' <summary>
    ''' True only after VB_DB finds a matching database row. When True, a ROM dump is checked
    ''' against DB_CRC_STR and saved files are named from the title labels. When False, no CRC check
    ''' is made and the file name is left empty.
    ''' </summary>
    Private 自動手動 As Boolean                 '自動なのか手動なのかのスイッチ

    ''' <summary>
    ''' CRC32 text taken from the matched database row. It is compared against the computed dump CRC
    ''' only while 自動手動 is True, so a value left over from an earlier cartridge is never used after
    ''' a failed lookup.
    ''' </summary>
    Private DB_CRC_STR As String

    Private Sub Form1_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        Try
            ' Item order matters: Button_ROM吸い出し_Click maps SelectedIndex 1..10 to byte counts,
            ' and VB_DB maps the database Mbit text back to these same indices. Index 0 is a
            ' placeholder that makes the dump button do nothing.
            ComboBox_ROM_SIZE.Items.Add("選択してください")
            ComboBox_ROM_SIZE.Items.Add("  1Mbit [  128Kbyte]")
            ComboBox_ROM_SIZE.Items.Add("  2Mbit [  256Kbyte]")
            ComboBox_ROM_SIZE.Items.Add("  4Mbit [  512Kbyte]")
            ComboBox_ROM_SIZE.Items.Add("  8Mbit [ 1024Kbyte]")
            ComboBox_ROM_SIZE.Items.Add(" 16Mbit [ 2048Kbyte]")
            ComboBox_ROM_SIZE.Items.Add(" 24Mbit [ 3072Kbyte]")
            ComboBox_ROM_SIZE.Items.Add(" 32Mbit [ 4096Kbyte]")
            ComboBox_ROM_SIZE.Items.Add(" 48Mbit [ 6144Kbyte]")
            ComboBox_ROM_SIZE.Items.Add(" 64Mbit [ 8192Kbyte]")
            ComboBox_ROM_SIZE.Items.Add("128Mbit [16384Kbyte]")
            ComboBox_ROM_SIZE.SelectedIndex = 0

            ' Index 0 (placeholder) and index 1 (no SRAM) make the RAM buttons return at once.
            ' Index 2 is 0x2000 bytes and index 3 is 0x8000 bytes.
            ComboBox_RAM_SIZE_TYPE.Items.Add("選択してください")
            ComboBox_RAM_SIZE_TYPE.Items.Add("SRAMなし")
            ComboBox_RAM_SIZE_TYPE.Items.Add(" 64Kbit [   8Kbyte]")
            ComboBox_RAM_SIZE_TYPE.Items.Add("256Kbit [  32Kbyte]")
            ComboBox_RAM_SIZE_TYPE.SelectedIndex = 0

            ' Counts running processes that share this executable's name. A count above 1 means
            ' another copy is already open, so this form closes and the ApplicationExit handler
            ' below is never attached.
            If (Diagnostics.Process.GetProcessesByName( _
                 Diagnostics.Process.GetCurrentProcess.ProcessName _
               ).Length > 1) Then
                MessageBox.Show(Me, "多重起動はできません。", _
                                    "ＲＡＭツール", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Close()
                Exit Sub
            End If

            メイン_HDL = Me     'フォームハンドルを入れる
            ' Both table setups run before 初期設定完了 is set. An exception in either one is shown in a
            ' message box, and the exit handler is then skipped.
            Call 表示１６進文字列テーブル初期設定()
            Call 表示文字列テーブル初期設定()

            LIST1 = Me.ListView1
            初期設定完了 = 1

        Catch ex As System.Exception

            MessageBox.Show(ex.Message)
            Exit Sub
        End Try

        ' The handler is attached only after a successful load. It closes the USB handle if the
        ' form-closing path did not already do so.
        AddHandler Application.ApplicationExit, AddressOf Application_ApplicationExit       'アプリケーション終了処理

        Exit Sub
    End Sub
    '******************************************************************************************
    '＊アプリケーション終了処理
    '******************************************************************************************
    Private Sub Application_ApplicationExit(ByVal sender As Object, ByVal e As System.EventArgs)
        ' オープンＳＷ is cleared after the close, so a later close path will not close the same handle
        ' again.
        If オープンＳＷ = 1 Then
            DLL_USB_CLOSE(CUSB_HANDLE)
            オープンＳＷ = 0
        End If
        ' The handler detaches itself so it runs only once.
        RemoveHandler Application.ApplicationExit, AddressOf Application_ApplicationExit

        Exit Sub
    End Sub

    '******************************************************************************************
    '＊ＰＩＣ３２ＵＳＢ装置のオープン処理  （ＰＩＣ３２接続ボタン）
    '******************************************************************************************
    Private Sub PIC32接続ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PIC32接続_Menu.Click

        Dim ERR_ret_INIT As Integer
        Dim DATA(16) As Byte
        Dim time As String

        ' Minutes and seconds as four digits. For example, 12:07:35 gives "0735", so DATA(0..3)
        ' become 0, 7, 3, 5 and DATA(4) is 0. These bytes go to DLL_USB_INIT together with the
        ' firmware data.
        time = Now().ToString("mmss")

        'すでに、オープンされている場合は、処理を行わない
        If (オープンＳＷ = 1) Then
            System.Media.SystemSounds.Beep.Play()
            LIST_MSG("ＰＩＣ３２ＵＳＢ装置を既に使用中です")
            LIST_MSG("")
            Exit Sub
        End If

        ' Each character is a single digit, so each CType gives a byte value from 0 to 9.
        DATA(0) = CType(Mid(time, 1, 1), Byte)
        DATA(1) = CType(Mid(time, 2, 1), Byte)
        DATA(2) = CType(Mid(time, 3, 1), Byte)
        DATA(3) = CType(Mid(time, 4, 1), Byte)
        DATA(4) = 0


        ' The handle is zeroed before the init call so a stale value from an earlier session is
        ' not reused.
        CUSB_HANDLE = 0

        ERR_ret_INIT = DLL_USB_INIT(CUSB_HANDLE, fw_bin_DEF.fw_bin_HEX, DATA)                        ' _1_  デバイス接続のチェックとＵＳＢデバイス名、ハンドルの取得

        ' Only a return of 0 counts as success. On failure the method returns before カメレオン初期設定 and
        ' ポート入力, so those two steps run only once the device is open.
        If (ERR_ret_INIT = 0) Then

            オープンＳＷ = 1

            ' Connect is disabled and disconnect enabled so the menu matches オープンＳＷ. The ROM
            ' information group becomes usable only while the device is open.
            PIC32接続_Menu.Enabled = False
            PIC32切断_Menu.Enabled = True
            GroupBox_ROM情報.Enabled = True

            LIST_MSG("ＰＩＣ３２ＵＳＢ装置使用出来ます")
            LIST_MSG("")
            LIST_MSG("スイッチをONにしてください")
            LIST_MSG("")
        Else

            'ＰＩＣ３２ＵＳＢ装置が使用できない
            System.Media.SystemSounds.Beep.Play()
            LIST_MSG("ＰＩＣ３２ＵＳＢ装置を使用できません")
            LIST_MSG("")
            Exit Sub
        End If

        カメレオン初期設定()

        ポート入力()

    End Sub
    '******************************************************************************************
    '＊ＰＩＣ３２ＵＳＢ装置の切断（クローズ）処理  （ＰＩＣ３２切断ボタン）
    '******************************************************************************************
    Private Sub PIC32切断ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PIC32切断_Menu.Click
        ' Disconnect is the reverse of connect: it closes the handle, clears the shown cartridge
        ' data and disables every ROM/RAM group.
        Dim ERR_ret_CLOSE As Integer

        'オープンされていなかった場合は、処理を行わない
        If (オープンＳＷ = 0) Then
            LIST_MSG("ＰＩＣ３２ＵＳＢ装置は使用中ではありません")
            LIST_MSG("")
            System.Media.SystemSounds.Beep.Play()
            Exit Sub
        End If

        ' The state is updated only when the close returns 0. On failure オープンＳＷ stays 1 and the
        ' menus are left unchanged, so the user can try disconnecting again.
        ERR_ret_CLOSE = DLL_USB_CLOSE(CUSB_HANDLE)                        ' _5_  デバイスのクローズ


        '下記の条件にて装置を使用不能に設定
        If (ERR_ret_CLOSE = 0) Then
            オープンＳＷ = 0

            PIC32接続_Menu.Enabled = True
            PIC32切断_Menu.Enabled = False

            '▼クリア処理を行う
            Call クリア()

            GroupBox_ROM情報.Enabled = False
            ' The ROM information button is enabled here even though its group is disabled, so
            ' after the next connect the flow starts again from ROM information.
            Button_ROM情報取得.Enabled = True
            Button_カートリッジ交換.Enabled = False


            'GroupBox_ROM吸い出しボタン・RAM読込ボタン-書込ボタンのクリア
            GroupBox_ROM.Enabled = False
            GroupBox_RAM.Enabled = False

            LIST_MSG("ＰＩＣ３２ＵＳＢ装置使用を終了しました。")
            LIST_MSG("")
            LIST_MSG("スイッチをOFFにしてください")
            LIST_MSG("")

        Else
            System.Media.SystemSounds.Beep.Play()
            LIST_MSG("ＰＩＣ３２ＵＳＢ装置を使用を終了出来ません。")
            LIST_MSG("")
            Exit Sub
        End If


    End Sub

    '******************************************************************************************
    '＊強制終了をさせない為の処理  （- :VB吸い出し終了は禁止）
    '******************************************************************************************
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing


        ' While 書込中SW is 1, the form can be closed only by choosing Yes. Environment.Exit then
        ' ends the process with code 10 at once, without closing the USB handle. Any other answer
        ' cancels the close.
        If (書込中SW = 1) Then

            MsgBox("現在書き込み中なので終了できません。" & vbCrLf & "書込み中止ボタンを押して書き込みが終了してから終了させてください")

            If MessageBox.Show("現在書き込み中なので終了できません。" & vbCr & "強制終了しますか?", _
                            "書込み中止", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then

                MsgBox("強制終了しますので、吸出し機本体はＵＳＢケーブルから抜いて、起動後再接続して下さい。")
                Environment.Exit(10)
            End If

            'キャンセル
            e.Cancel = True

        Else
            ' On a normal close the USB handle is released here, and オープンＳＷ is cleared so the
            ' ApplicationExit handler does not close it a second time.
            If (オープンＳＷ = 1) Then
                DLL_USB_CLOSE(CUSB_HANDLE)
                オープンＳＷ = 0
            End If
        End If
    End Sub


    '******************************************************************************************
    '＊設定ボタン
    '******************************************************************************************
    Private Sub 設定ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 設定ToolStripMenuItem.Click
        ' Shown modally, so the main form stays blocked until the dialog is closed.
        Dim Dkakunin As New 設定()
        Dkakunin.ShowDialog(Me)
    End Sub

    '******************************************************************************************
    '＊ファイルメニュ→吸い出し ボタン処理
    '******************************************************************************************
    Private Sub 吸い出しToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 吸い出しToolStripMenuItem.Click
        ' Shown modally, as with the settings dialog.
        Dim Dkakunin As New ROM吸い出し()
        Dkakunin.ShowDialog(Me)
    End Sub

    '******************************************************************************************
    '＊（ポップアップ）ログクリア
    '******************************************************************************************
    Private Sub ログクリアToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ログクリアToolStripMenuItem.Click
        ' Clears only the on-screen log, not any cartridge state.
        ListView1.Items.Clear()
        Exit Sub
    End Sub

    '******************************************************************************************
    '＊カートリッジ交換ボタン押されると気
    '******************************************************************************************
    Private Sub Button_カートリッジ交換_Click(sender As Object, e As EventArgs) Handles Button_カートリッジ交換.Click
        ' Clears the shown cartridge data and sets both combo boxes back to index 0, so the dump
        ' and RAM buttons do nothing until ROM information is read again or sizes are chosen by
        ' hand. Only the ROM information button is left active for the next cartridge.
        Call クリア()
        Button_ROM情報取得.Enabled = True
        Button_カートリッジ交換.Enabled = False
        GroupBox_ROM.Enabled = False
        GroupBox_RAM.Enabled = False

        LIST_MSG("①スイッチをOFFにします。")
        LIST_COLOR(Color.Blue)
        LIST_MSG("②カートリッジを抜き取ります。")
        LIST_COLOR(Color.Blue)
        LIST_MSG("③接点復活剤で端子を綺麗にします。")
        LIST_COLOR(Color.Blue)
        LIST_MSG("④カートリッジを差し込みます。")
        LIST_COLOR(Color.Blue)
        LIST_MSG("⑤スイッチをONにします。")
        LIST_COLOR(Color.Blue)
        LIST_MSG("⑥「ROM情報取得」をクリックします。")
        LIST_COLOR(Color.Blue)
        LIST_MSG("")

        ポート入力()

    End Sub

    '******************************************************************************************
    '＊バーチャルボーイ一覧から情報をクリアする。
    '******************************************************************************************
    Public Sub クリア()
        ' The label text "----" marks "no data". Resetting the combo boxes to index 0 makes the
        ' dump and RAM handlers return early.
        VB_TITLE.Text = "----"
        VB_ROM_SIZE.Text = "----"
        VB_RAM_SIZE.Text = "----"
        VB_ROM_TITLE.Text = "----"
        Label_CRC_読込.Text = "--------"
        Label_CRC_書込.Text = "--------"
        ComboBox_ROM_SIZE.SelectedIndex = 0
        ComboBox_RAM_SIZE_TYPE.SelectedIndex = 0
        ' Saving after a RAM read is on by default, and the dump display is off, after every
        ' clear.
        SAVE.Checked = True
        DUMP_DISP.Checked = False
        Exit Sub
    End Sub


    '******************************************************************************************
    '＊ROM情報取得 ボタン処理
    '******************************************************************************************
    Private Sub Button_ROM情報取得_Click(sender As Object, e As EventArgs) Handles Button_ROM情報取得.Click

        ' The header fields are read from fixed offsets in ReadData. The byte at 0x7DFB must equal
        ' 0x56 for the header to count as present, and that same byte is the first of the four
        ' product-code characters.
        Dim l_VB_TITLE As String
        Dim l_VB_HINBAN As String
        Dim l_VB_RTS As Integer

        自動手動 = False
        ' Reads the header block into ReadData with these fixed arguments. The offsets used below
        ' are relative to that buffer.
        VB_ROM_READ(&H8000, &HFF8000, False)

        If ReadData(&H7DFB) = &H56 Then
            l_VB_TITLE = JIS_WORD(ReadData, &H7DE0, 20)
            l_VB_HINBAN = JIS_WORD(ReadData, &H7DFB, 4)
            ' RTS is a single byte compared numerically with the hex field in the database.
            l_VB_RTS = ReadData(&H7FF0)

            VB_DB(l_VB_TITLE, l_VB_HINBAN, l_VB_RTS)

        Else
            ' Only the labels are reset. The combo boxes keep whatever the user chose, so sizes
            ' can still be set by hand.
            VB_TITLE.Text = "----"
            VB_ROM_TITLE.Text = "----"
            VB_ROM_SIZE.Text = "----"
            VB_RAM_SIZE.Text = "----"
            LIST_MSG("ROM情報が取得できません。")
            LIST_COLOR(Color.Red)
            LIST_MSG("")
            LIST_MSG("カートリッジを抜き取って端子を綺麗にするか、")
            LIST_COLOR(Color.Red)
            LIST_MSG("手動でサイズを設定してください。")
            LIST_COLOR(Color.Red)
            LIST_MSG("")
        End If

        ' The ROM and RAM groups are enabled whether or not the lookup matched, so a manual dump
        ' or RAM transfer is still possible.
        GroupBox_ROM.Enabled = True
        GroupBox_RAM.Enabled = True
        Button_ROM情報取得.Enabled = False
        Button_カートリッジ交換.Enabled = True

        ポート入力()
        Exit Sub
    End Sub

    '******************************************************************************************
    '＊ＶＢのデータベースから合致するのを検索
    '******************************************************************************************
    Sub VB_DB(ByVal DATA_TITLE As String, ByVal DATA_HINBAN As String, ByVal DATA_RTS As Integer)

        ' Scans the VB_TITLE resource line by line for a row whose ROM title, product code and RTS
        ' all equal the values read from the cartridge. The first match fills the labels and combo
        ' boxes, sets 自動手動 and returns. With no match, only the labels are reset.
        Dim VB_SPLIT2() As String


        Dim strReader As New System.IO.StringReader(My.Resources.VB_TITLE)
        'strReaderに指定のリソースの文字列を読み込む
        Dim line As String = strReader.ReadLine()
        While Not IsNothing(line)
            'カンマで区切って、全部配列に入れる
            VB_SPLIT2 = line.Split(","c)

            Dim DB_CRC = VB_SPLIT2(1)
            Dim DB_TITLE = VB_SPLIT2(2)
            Dim DB_ROM_TITLE = VB_SPLIT2(3)

            Dim DB_RTS_ASC = VB_SPLIT2(4)
            Dim DB_HINBAN = VB_SPLIT2(5)

            Dim DB_ROM_SIZE = VB_SPLIT2(6)
            Dim DB_RAM_SIZE = VB_SPLIT2(7)

            ' The RTS text is read as hex by adding the "&H" prefix. For example, "31" becomes 49.
            Dim DB_RTS = CInt("&H" & DB_RTS_ASC)

            If (DATA_TITLE = DB_ROM_TITLE) Then
                If (DATA_HINBAN = DB_HINBAN) Then
                    If DATA_RTS = DB_RTS Then
                        ' Kept for the dump handler, which compares it against the computed CRC of
                        ' the whole ROM.
                        DB_CRC_STR = DB_CRC
                        VB_TITLE.Text = DB_TITLE
                        VB_ROM_TITLE.Text = DB_ROM_TITLE
                        VB_ROM_SIZE.Text = DB_ROM_SIZE & " Mbit"
                        If (DB_RAM_SIZE = "-") Then
                            VB_RAM_SIZE.Text = DB_RAM_SIZE
                        Else
                            Dim Ram_Kbyte As Integer         'Kbyte単位
                            ' The database gives Kbyte; the label shows Kbit. For example, "8"
                            ' gives 8 * 8 = 64 Kbit, and "32" gives 256 Kbit.
                            Ram_Kbyte = Convert.ToInt32(DB_RAM_SIZE)
                            VB_RAM_SIZE.Text = Ram_Kbyte * 8 & " Kbit"
                        End If


                        ' Turns the Mbit text into the matching ROM combo index from Form1_Load.
                        ' For example, "24" selects index 6, which the dump handler turns into
                        ' 0x300000 bytes. Any unlisted size selects the placeholder, and the dump
                        ' is then refused.
                        If (DB_ROM_SIZE = "1") Then
                            ComboBox_ROM_SIZE.SelectedIndex = 1

                        ElseIf (DB_ROM_SIZE = "2") Then
                            ComboBox_ROM_SIZE.SelectedIndex = 2

                        ElseIf (DB_ROM_SIZE = "4") Then
                            ComboBox_ROM_SIZE.SelectedIndex = 3

                        ElseIf (DB_ROM_SIZE = "8") Then
                            ComboBox_ROM_SIZE.SelectedIndex = 4

                        ElseIf (DB_ROM_SIZE = "16") Then
                            ComboBox_ROM_SIZE.SelectedIndex = 5

                        ElseIf (DB_ROM_SIZE = "24") Then
                            ComboBox_ROM_SIZE.SelectedIndex = 6

                        ElseIf (DB_ROM_SIZE = "32") Then
                            ComboBox_ROM_SIZE.SelectedIndex = 7

                        ElseIf (DB_ROM_SIZE = "48") Then
                            ComboBox_ROM_SIZE.SelectedIndex = 8

                        ElseIf (DB_ROM_SIZE = "64") Then
                            ComboBox_ROM_SIZE.SelectedIndex = 9

                        ElseIf (DB_ROM_SIZE = "128") Then
                            ComboBox_ROM_SIZE.SelectedIndex = 10

                        Else
                            ComboBox_ROM_SIZE.SelectedIndex = 0

                        End If

                        ' "-" selects "no SRAM". "8" and "32" (Kbyte) select the 64 and 256 Kbit
                        ' entries, and any other value selects the placeholder.
                        If (DB_RAM_SIZE = "-") Then
                            ComboBox_RAM_SIZE_TYPE.SelectedIndex = 1
                        ElseIf (DB_RAM_SIZE = "8") Then
                            ComboBox_RAM_SIZE_TYPE.SelectedIndex = 2
                        ElseIf (DB_RAM_SIZE = "32") Then
                            ComboBox_RAM_SIZE_TYPE.SelectedIndex = 3
                        Else
                            ComboBox_RAM_SIZE_TYPE.SelectedIndex = 0
                        End If
                        自動手動 = True

                        LIST_MSG("ROM情報取得OK")
                        LIST_MSG("")
                        Exit Sub

                    End If
                End If
            End If

            '次の行を読み込む
            line = strReader.ReadLine()
        End While

        ' Reached only when no row matched. 自動手動 stays False, so later saves use an empty file
        ' name and the dump is not CRC-checked.
        VB_TITLE.Text = "----"
        VB_ROM_TITLE.Text = "----"
        VB_ROM_SIZE.Text = "----"
        VB_RAM_SIZE.Text = "----"
        LIST_MSG("データベースが見つかりません。")
        LIST_COLOR(Color.Red)
        LIST_MSG("")
        LIST_MSG("カートリッジを抜き取って端子を綺麗にするか、")
        LIST_COLOR(Color.Red)
        LIST_MSG("手動でサイズを設定してください。")
        LIST_COLOR(Color.Red)
        LIST_MSG("")

    End Sub


    '******************************************************************************************
    '＊ROM吸い出し ボタン処理
    '******************************************************************************************
    Private Sub Button_ROM吸い出し_Click(sender As Object, e As EventArgs) Handles Button_ROM吸い出し.Click

        ' Each index gives its Mbit size in bytes. For example, index 6 is 24 Mbit = 3 × 0x100000
        ' = 0x300000 bytes, and index 10 is 128 Mbit = 0x1000000 bytes.
        Dim DUMP_SIZE As Integer
        Dim MSG_BOX_RET As Integer

        ' The placeholder index returns before any control is disabled or any read is made.
        If (ComboBox_ROM_SIZE.SelectedIndex = 0) Then
            Exit Sub
        ElseIf (ComboBox_ROM_SIZE.SelectedIndex = 1) Then
            DUMP_SIZE = &H20000
        ElseIf (ComboBox_ROM_SIZE.SelectedIndex = 2) Then
            DUMP_SIZE = &H40000
        ElseIf (ComboBox_ROM_SIZE.SelectedIndex = 3) Then
            DUMP_SIZE = &H80000
        ElseIf (ComboBox_ROM_SIZE.SelectedIndex = 4) Then
            DUMP_SIZE = &H100000
        ElseIf (ComboBox_ROM_SIZE.SelectedIndex = 5) Then
            DUMP_SIZE = &H200000
        ElseIf (ComboBox_ROM_SIZE.SelectedIndex = 6) Then
            DUMP_SIZE = &H300000
        ElseIf (ComboBox_ROM_SIZE.SelectedIndex = 7) Then
            DUMP_SIZE = &H400000
        ElseIf (ComboBox_ROM_SIZE.SelectedIndex = 8) Then
            DUMP_SIZE = &H600000
        ElseIf (ComboBox_ROM_SIZE.SelectedIndex = 9) Then
            DUMP_SIZE = &H800000
        ElseIf (ComboBox_ROM_SIZE.SelectedIndex = 10) Then
            DUMP_SIZE = &H1000000
        End If

        設定ToolStripMenuItem.Enabled = False
        Button_ROM吸い出し.Enabled = False
        GroupBox_RAM.Enabled = False
        Button_カートリッジ交換.Enabled = False
        PIC32切断_Menu.Enabled = False

        LIST_MSG("ROM：吸い出し開始")
        LIST_COLOR(Color.Blue)
        LIST_MSG("ROM：吸い出し中")
        Application.DoEvents()

        ' Reads DUMP_SIZE bytes starting at 0 into ReadData. The CRC then covers the whole buffer,
        ' from index 0 to Length - 1.
        VB_ROM_READ(DUMP_SIZE, 0, True)
        Dim CRC32_ALL As String
        CRC32_ALL = CRC計算(ReadData, 0, ReadData.Length - 1)

        Label_ROM_CRC.Text = CRC32_ALL

        Dim ret As Boolean
        ret = True

        ' A CRC is compared only after a database match. In manual mode ret stays True, so the
        ' save goes ahead without a prompt.
        If (自動手動) Then
            If (CRC32_ALL = DB_CRC_STR) Then
                LIST_MSG("ROM：吸い出し状況 [データベースCRC32と一致 (CAL:" & CRC32_ALL & " / DB:" & DB_CRC_STR & ")]")
                ret = True
            Else
                LIST_MSG("ROM：吸い出し状況 [データベースCRC32と不一致 (CAL:" & CRC32_ALL & " / DB:" & DB_CRC_STR & ")]")
                LIST_COLOR(Color.Red)
                ret = False
            End If
        End If
        LIST_MSG("ROM：吸い出し完了")
        LIST_COLOR(Color.Blue)
        LIST_MSG("")

        ' With no mismatch the save goes ahead without asking.
        MSG_BOX_RET = MsgBoxResult.Yes

        If (ret = False) Then
            MSG_BOX_RET = MsgBox("CRC32不一致です。" & vbCrLf & "保存しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "CRC32不一致")
        End If
        If (MSG_BOX_RET = MsgBoxResult.Yes) Then

            Dim ファイル名 As String = ""

            ' In manual mode the name stays empty. The TITLE setting chooses between the display
            ' title and the ROM title taken from the database row.
            If (自動手動) Then
                '保存ファイル名の設定
                If My.Settings.TITLE Then
                    ファイル名 = VB_TITLE.Text
                Else
                    ファイル名 = VB_ROM_TITLE.Text
                End If
            End If

            ファイル保存(ReadData, ファイル名, "VBファイル|*.vb")
        End If

        設定ToolStripMenuItem.Enabled = True
        ' Controls are re-enabled on every path through the handler, including a declined save,
        ' and this mirrors the list disabled before the read.
        Button_ROM吸い出し.Enabled = True
        GroupBox_RAM.Enabled = True
        Button_カートリッジ交換.Enabled = True
        PIC32切断_Menu.Enabled = True

        ポート入力()

    End Sub

    '******************************************************************************************
    '＊RAM読込 ボタン処理
    '******************************************************************************************
    Private Sub Button_RAM読込_Click(sender As Object, e As EventArgs) Handles Button_RAM読込.Click

        Dim ERR_ret As Boolean
        Dim MSG_BOX_RET As Integer
        Dim CRC32_READ_1 As String = ""
        Dim CRC32_READ_2 As String = ""

        ' Index 0 and "no SRAM" both return before anything is disabled.
        If (ComboBox_RAM_SIZE_TYPE.SelectedIndex = 0) Then
            '(何もない時)
            Exit Sub
        ElseIf (ComboBox_RAM_SIZE_TYPE.SelectedIndex = 1) Then
            'SRAMなし
            Exit Sub
        End If

        Dim saizu As Integer
        Dim ff As Integer

        ' Only indices 2 and 3 remain possible here, given the four items added at load, so ff is
        ' always 1 when the read is reached.
        If (ComboBox_RAM_SIZE_TYPE.SelectedIndex = 2) Then              '(64Kbit)
            saizu = &H2000
            ff = 1
        ElseIf (ComboBox_RAM_SIZE_TYPE.SelectedIndex = 3) Then          '(256Kbit)
            saizu = &H8000
            ff = 1

        End If

        設定ToolStripMenuItem.Enabled = False
        Button_RAM読込.Enabled = False
        Button_RAM書込.Enabled = False
        GroupBox_ROM.Enabled = False

        Button_カートリッジ交換.Enabled = False
        PIC32切断_Menu.Enabled = False


        LIST_MSG("RAM：読込開始")
        LIST_COLOR(Color.Blue)

        LIST_MSG("RAM：読込中(1回目)")
        Application.DoEvents()

        ' The RAM is read twice and the two CRCs compared. A mismatch shows the reads are not
        ' stable. The second read is the one left in ReadData, so it is the one shown, displayed
        ' and saved.
        If (ff = 1) Then

            VB_SRAM_READ(saizu, True)
            CRC32_READ_1 = CRC計算(ReadData, 0, ReadData.Length - 1)

            LIST_MSG("RAM：読込中(2回目)")
            Application.DoEvents()

            VB_SRAM_READ(saizu, True)
            CRC32_READ_2 = CRC計算(ReadData, 0, ReadData.Length - 1)
        End If


        If (DUMP_DISP.Checked = True) Then
            ダンプ表示2(0, saizu)
        End If

        ' The label shows the CRC of the second read, which matches the bytes that get saved.
        Label_CRC_読込.Text = CRC32_READ_2


        If (CRC32_READ_1 = CRC32_READ_2) Then
            LIST_MSG("RAM：読込状況 [読込OK 1回目と2回目のCRC32一致]")
            ERR_ret = False
        Else
            LIST_MSG("RAM：読込状況 [読込NG 1回目と2回目のCRC32不一致]")
            LIST_COLOR(Color.Red)
            ERR_ret = True
        End If

        LIST_MSG("RAM：読込完了")
        LIST_COLOR(Color.Blue)
        LIST_MSG("")

        ' With SAVE unchecked, nothing is saved and no prompt is shown, even after a CRC mismatch.
        If (SAVE.Checked = True) Then
            MSG_BOX_RET = MsgBoxResult.Yes

            If (ERR_ret) Then
                MSG_BOX_RET = MsgBox("CRC32不一致です。" & vbCrLf & "保存しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "CRC32不一致")
            End If
            If (MSG_BOX_RET = MsgBoxResult.Yes) Then

                Dim ファイル名 As String = ""

                If (自動手動) Then
                    '保存ファイル名の設定
                    If My.Settings.TITLE Then
                        ファイル名 = VB_TITLE.Text
                    Else
                        ファイル名 = VB_ROM_TITLE.Text
                    End If
                End If

                ファイル保存(ReadData, ファイル名, "savファイル|*.sav|srmファイル|*.srm")

            End If
        End If

        '処理の後、SRAMは使わない時にはポート入力に設定しておく
        設定ToolStripMenuItem.Enabled = True
        Button_RAM読込.Enabled = True
        Button_RAM書込.Enabled = True
        GroupBox_ROM.Enabled = True
        Button_カートリッジ交換.Enabled = True
        PIC32切断_Menu.Enabled = True
        ポート入力()

    End Sub

    '******************************************************************************************
    '＊RAM書込 ボタン処理
    '******************************************************************************************
    Private Sub Button_RAM書込_Click(sender As Object, e As EventArgs) Handles Button_RAM書込.Click

        Dim saizu As Integer
        Dim ff As Integer

        ' The size rules match the RAM read handler: index 2 is 0x2000 bytes, index 3 is 0x8000
        ' bytes, and indices 0 and 1 return at once.
        If (ComboBox_RAM_SIZE_TYPE.SelectedIndex = 0) Then
            '(何もない時)
            Exit Sub
        ElseIf (ComboBox_RAM_SIZE_TYPE.SelectedIndex = 1) Then
            'SRAMなし
            Exit Sub
        End If


        If (ComboBox_RAM_SIZE_TYPE.SelectedIndex = 2) Then
            saizu = &H2000
            ff = 1
        ElseIf (ComboBox_RAM_SIZE_TYPE.SelectedIndex = 3) Then
            saizu = &H8000
            ff = 1
        End If

        設定ToolStripMenuItem.Enabled = False
        Button_RAM読込.Enabled = False
        Button_RAM書込.Enabled = False
        GroupBox_ROM.Enabled = False
        Button_カートリッジ交換.Enabled = False
        PIC32切断_Menu.Enabled = False

        ' When no file is opened, the same controls disabled just above are re-enabled before
        ' returning, and ポート入力 is not called on that path.
        If (ファイルを開く("セーブファイル|*.sav;*.srm") = False) Then
            設定ToolStripMenuItem.Enabled = True
            Button_RAM読込.Enabled = True
            Button_RAM書込.Enabled = True
            GroupBox_ROM.Enabled = True
            Button_カートリッジ交換.Enabled = True
            PIC32切断_Menu.Enabled = True
            Exit Sub
        End If

        ' WriteData is resized to exactly the SRAM size. A longer file is cut short and a shorter
        ' one is padded with zero bytes. For example, a 0x2000 save keeps indices 0 to 8191. The
        ' expected CRC is taken after this resize.
        ReDim Preserve WriteData(saizu - 1)
        Dim CRC32_WRITE_1 As String
        CRC32_WRITE_1 = CRC計算(WriteData, 0, WriteData.Length - 1)

        Label_CRC_書込.Text = CRC32_WRITE_1

        LIST_MSG("RAM：書込開始")
        LIST_COLOR(Color.Blue)
        LIST_MSG("RAM：書込中")
        Application.DoEvents()

        Dim CRC32_READ_2 As String

        ' After writing, the SRAM is read back into ReadData. Its CRC is compared with the CRC of
        ' the data that was written, so a match confirms the write.
        If (ff = 1) Then
            VB_SRAM_WRITE(saizu, True)
            LIST_MSG("RAM：書込確認中")
            Application.DoEvents()
            VB_SRAM_READ(saizu, True)
        End If
        CRC32_READ_2 = CRC計算(ReadData, 0, ReadData.Length - 1)
        If (CRC32_READ_2 = CRC32_WRITE_1) Then
            LIST_MSG("RAM：書込状況 [書込OK CRC32一致]")
        Else
            LIST_MSG("RAM：書込状況 [書込NG CRC32不一致]")
            LIST_COLOR(Color.Red)
        End If

        LIST_MSG("RAM：書込完了")
        LIST_COLOR(Color.Blue)
        LIST_MSG("")

        '処理の後、SRAMは使わない時にはポート入力に設定しておく
        設定ToolStripMenuItem.Enabled = True
        Button_RAM読込.Enabled = True
        Button_RAM書込.Enabled = True
        GroupBox_ROM.Enabled = True
        Button_カートリッジ交換.Enabled = True
        PIC32切断_Menu.Enabled = True
        ポート入力()

    End Sub

End Class
