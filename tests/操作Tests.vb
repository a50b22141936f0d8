Imports VB吸い出し2_PIC32
Imports 設定値 = VB吸い出し2_PIC32.My.MySettings

' One test for each thing a user does, each through Form1 as the program starts it.
Public Class 操作Tests
    Inherits 画面

    <Fact>
    Public Sub 起動_サイズ一覧とログ()
        ' The size list holds 11 entries with 128Mbit last, and the RAM list holds 4, with the
        ' prompt text showing at start.
        Assert.Equal(11, F.ComboBox_ROM_SIZE.Items.Count)
        Assert.Equal("128Mbit [16384Kbyte]", F.ComboBox_ROM_SIZE.Items(10))
        Assert.Equal(4, F.ComboBox_RAM_SIZE_TYPE.Items.Count)
        Assert.Equal("選択してください", F.ComboBox_RAM_SIZE_TYPE.Text)
        ' LIST_MSG writes to F.ListView1, which ログ reads, and the log starts empty.
        LIST_MSG("ログ")
        Assert.Equal({"ログ"}, ログ())
    End Sub

    <Fact>
    Public Sub PIC32接続()
        ' With a path that has no file, PIC32USB's DLL_USB_INIT returns 1, which the form reports
        ' as the first log line.
        Environment.SetEnvironmentVariable("VB_CART_ROM", IO.Path.Combine(フォルダ, "none.vb"))
        F.PIC32接続_Menu.PerformClick()
        Assert.Equal("ＰＩＣ３２ＵＳＢ装置を使用できません", ログ()(0))
        Assert.False(F.GroupBox_ROM情報.Enabled)

        Environment.SetEnvironmentVariable("VB_CART_ROM", ROMファイル)
        F.PIC32接続_Menu.PerformClick()
        Assert.Contains("ＰＩＣ３２ＵＳＢ装置使用出来ます", ログ())
        Assert.True(F.GroupBox_ROM情報.Enabled)
        Assert.False(F.PIC32接続_Menu.Enabled)

        ' The menu item is disabled while open; the handler still refuses a second open.
        F.PIC32接続_Menu.Enabled = True
        F.PIC32接続_Menu.PerformClick()
        Assert.Contains("ＰＩＣ３２ＵＳＢ装置を既に使用中です", ログ())
    End Sub

    <Fact>
    Public Sub PIC32切断()
        ' Disabled while nothing is open; the handler still refuses.
        F.PIC32切断_Menu.Enabled = True
        F.PIC32切断_Menu.PerformClick()
        Assert.Equal("ＰＩＣ３２ＵＳＢ装置は使用中ではありません", ログ()(0))

        接続して情報取得()
        F.PIC32切断_Menu.PerformClick()
        Assert.Contains("ＰＩＣ３２ＵＳＢ装置使用を終了しました。", ログ())
        Assert.Equal(0, オープンＳＷ)
        Assert.Equal("----", F.VB_TITLE.Text)
        Assert.False(F.GroupBox_ROM情報.Enabled)
        Assert.False(F.GroupBox_ROM.Enabled)
        Assert.True(F.PIC32接続_Menu.Enabled)
    End Sub

    <Fact>
    Public Sub ROM情報取得_データベースと一致()
        接続して情報取得()
        ' The default cartridge, TELEROBOXER with code VTBJ, matches a database line, and its
        ' &H100000-byte image is the 8 Mbit shown.
        Assert.Equal("Teleroboxer", F.VB_TITLE.Text)
        Assert.Equal("TELEROBOXER", F.VB_ROM_TITLE.Text)
        Assert.Equal("8 Mbit", F.VB_ROM_SIZE.Text)
        Assert.Equal("64 Kbit", F.VB_RAM_SIZE.Text)
        Assert.Equal(4, F.ComboBox_ROM_SIZE.SelectedIndex)
        Assert.Equal(2, F.ComboBox_RAM_SIZE_TYPE.SelectedIndex)
        Assert.Contains("ROM情報取得OK", ログ())
        Assert.True(F.GroupBox_ROM.Enabled)
    End Sub

    <Fact>
    Public Sub ROM情報取得_一致なしとヘッダーなし()
        カートリッジ("TELEROBOXER", "VTBE")
        接続して情報取得()
        ' Without a database match, the size list is left at index 0.
        Assert.Contains("データベースが見つかりません。", ログ())
        Assert.Equal(0, F.ComboBox_ROM_SIZE.SelectedIndex)

        カートリッジ("TELEROBOXER", "XTBJ")
        ' Disconnecting first is needed because a second connect is refused while the board is
        ' open.
        F.PIC32切断_Menu.PerformClick()
        接続して情報取得()
        ' With code XTBJ the form reports that no ROM information can be had, and the title stays
        ' "----", yet the ROM group is still enabled.
        Assert.Contains("ROM情報が取得できません。", ログ())
        Assert.Equal("----", F.VB_TITLE.Text)
        Assert.True(F.GroupBox_ROM.Enabled)
    End Sub

    <Fact>
    Public Sub ROM吸い出し_手動サイズで保存()
        カートリッジ("TELEROBOXER", "VTBE")         'no database line: the size is chosen by hand
        接続して情報取得()
        ' PIC32USB wraps ROM addresses at the image's end, so a 16 Mbit read returns the image
        ' twice.
        F.ComboBox_ROM_SIZE.SelectedIndex = 5       '16Mbit: the 8Mbit image twice
        Dim 保存先 As String = IO.Path.Combine(フォルダ, "dump.vb")
        答える(ファイル名(保存先))
        F.Button_ROM吸い出し.PerformClick()
        Assert.Equal(イメージ.Concat(イメージ), IO.File.ReadAllBytes(保存先))
        Assert.Equal("C0E4B6BB", F.Label_ROM_CRC.Text)
    End Sub

    <Fact>
    Public Sub ROM吸い出し_CRC32不一致は確認する()
        接続して情報取得()
        答える(ボタン("No"))
        ' The CRC differs from the database value, so the form asks, and answering No means no
        ' file dialog opens, which leaves cart.vb as the only file in the folder.
        F.Button_ROM吸い出し.PerformClick()
        Assert.Equal("48A1A23A", F.Label_ROM_CRC.Text)
        Assert.Contains("ROM：吸い出し状況 [データベースCRC32と不一致 (CAL:48A1A23A / DB:36103000)]", ログ())
        Assert.Equal(1, IO.Directory.GetFiles(フォルダ).Length)
    End Sub

    <Fact>
    Public Sub RAM読込()
        ' A fixed seed makes the 8 Kbyte contents the same on every run.
        Dim SRAM(&H1FFF) As Byte
        Call New Random(1).NextBytes(SRAM)
        IO.File.WriteAllBytes(SRAMファイル, SRAM)
        接続して情報取得()
        Dim 保存先 As String = IO.Path.Combine(フォルダ, "ram.sav")
        答える(ファイル名(保存先))
        F.Button_RAM読込.PerformClick()
        Assert.Equal(SRAM, IO.File.ReadAllBytes(保存先))
        Assert.Contains("RAM：読込状況 [読込OK 1回目と2回目のCRC32一致]", ログ())

        ' With saving off and dumping on, no file dialog opens and no file is added. The last dump
        ' row, labelled 00001FF0 as an index into ReadData, shows the last 16 bytes.
        F.SAVE.Checked = False
        F.DUMP_DISP.Checked = True
        F.Button_RAM読込.PerformClick()
        Assert.Equal(3, IO.Directory.GetFiles(フォルダ).Length)     'cart.vb, cart.sav, ram.sav: nothing new
        Dim 行 As String = String.Join(" ", SRAM.Skip(&H1FF0).Select(Function(B) B.ToString("X2")))
        Assert.Contains(ログ(), Function(L) L.StartsWith("00001FF0 : " & 行))
    End Sub

    <Fact>
    Public Sub RAM書込()
        接続して情報取得()
        Dim 書込 As String = IO.Path.Combine(フォルダ, "in.sav")
        IO.File.WriteAllBytes(書込, {1, 2, 3})
        答える(ボタン("Cancel"))
        ' Cancel sends nothing, and PIC32USB creates the save file only on a data request, so no
        ' file exists afterwards.
        F.Button_RAM書込.PerformClick()
        Assert.False(IO.File.Exists(SRAMファイル))
        Assert.True(F.Button_RAM書込.Enabled)

        答える(ファイル名(書込))
        F.Button_RAM書込.PerformClick()
        ' The three bytes are followed by zeros rather than PIC32USB's &HFF fill, so all &H2000
        ' bytes were sent, with the rest as zeros.
        Dim 期待(&H1FFF) As Byte
        期待(0) = 1 : 期待(1) = 2 : 期待(2) = 3
        Assert.Equal(期待, IO.File.ReadAllBytes(SRAMファイル))
        Assert.Contains("RAM：書込状況 [書込OK CRC32一致]", ログ())
        Assert.Equal(0, 書込中SW)
    End Sub

    <Fact>
    Public Sub カートリッジ交換()
        接続して情報取得()
        F.Button_カートリッジ交換.PerformClick()
        Assert.Equal("----", F.VB_ROM_TITLE.Text)
        Assert.Equal(0, F.ComboBox_ROM_SIZE.SelectedIndex)
        Assert.Equal(0, F.ComboBox_RAM_SIZE_TYPE.SelectedIndex)
        Assert.False(F.GroupBox_ROM.Enabled)
        Assert.False(F.GroupBox_RAM.Enabled)
        Assert.True(F.Button_ROM情報取得.Enabled)
        Assert.Contains("⑥「ROM情報取得」をクリックします。", ログ())

        カートリッジ("MARIO'S TENNIS", "VMTJ")      'another cartridge put in while connected
        ' Rewriting cart.vb changes its write time, so PIC32USB reads the image again on the next
        ' ROM command.
        F.Button_ROM情報取得.PerformClick()
        Assert.Equal("Mario's Tennis", F.VB_TITLE.Text)
        Assert.Equal("4 Mbit", F.VB_ROM_SIZE.Text)
    End Sub

    <Fact>
    Public Sub 設定_選択と保存ファイル名()
        ' Settings are shared by every test, so the Finally puts back TITLE off, ROMTITLE on,
        ' ROM低速 off and ROM中速 on.
        Dim 表示名 As String = Nothing
        Try
            答える(Sub(D)
                       CType(D.Controls.Find("RadioButton_TITLE", True)(0), RadioButton).PerformClick()
                       CType(D.Controls.Find("RadioButton_ROM低速", True)(0), RadioButton).PerformClick()
                       D.Close()
                   End Sub)
            F.設定ToolStripMenuItem.PerformClick()
            Assert.True(設定値.Default.TITLE)
            Assert.False(設定値.Default.ROMTITLE)
            Assert.True(設定値.Default.ROM低速)
            Assert.False(設定値.Default.ROM中速)

            接続して情報取得()
            答える(Sub(D)
                       表示名 = 入力欄(D).Text
                       ボタン("Cancel")(D)
                   End Sub)
            ' With TITLE chosen, the save dialog's name box holds the database title "Teleroboxer"
            ' rather than the header's "TELEROBOXER", and Cancel saves nothing.
            F.Button_RAM読込.PerformClick()
            Assert.Equal("Teleroboxer", 表示名)
        Finally
            設定値.Default.TITLE = False
            設定値.Default.ROMTITLE = True
            設定値.Default.ROM低速 = False
            設定値.Default.ROM中速 = True
        End Try
    End Sub

    <Fact>
    Public Sub ログクリア()
        接続して情報取得()
        F.ログクリアToolStripMenuItem.PerformClick()
        Assert.Empty(ログ())
    End Sub

    <Fact>
    Public Sub 閉じると切断する()
        F.PIC32接続_Menu.PerformClick()
        F.Close()
        Assert.Equal(0, オープンＳＷ)
    End Sub

    <Fact>
    Public Sub テスト画面_ROM吸い出し()
        F.PIC32接続_Menu.PerformClick()
        Dim 保存先 As String = IO.Path.Combine(フォルダ, "test.vb")
        答える(Sub(D)
                   ' Button2 reads &H20 bytes from ROM byte &H1000, which is word &H800, and the
                   ' dump labels them from 0. イメージ(&H1000) is (&H7000 + 8) And &HFF = &H08, the
                   ' first byte shown.
                   D.Controls("TextBox_ADDR").Text = "1000"
                   D.Controls("TextBox_SIZE").Text = "20"
                   CType(D.Controls("Button2"), Button).PerformClick()
                   ' Button3 reads with the dialog's other two boxes, which are left unchanged
                   ' here, and the file it saves holds the image's first &H80000 bytes.
                   CType(D.Controls("Button3"), Button).PerformClick()
                   D.Close()
               End Sub, ファイル名(保存先))
        F.吸い出しToolStripMenuItem.PerformClick()
        Assert.Contains("00000000 : 08 0F 16 1D 24 2B 32 39 40 47 4E 55 5C 63 6A 71 : ....$+29@GNU\cjq", ログ())
        Assert.Equal(イメージ.Take(&H80000), IO.File.ReadAllBytes(保存先))
    End Sub
End Class
