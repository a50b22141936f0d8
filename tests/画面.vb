Imports VB吸い出し2_PIC32

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Starts Form1 as the program does, with the board stand-in pointed at a cartridge image and a save
' file made here, and answers the dialogs that the form opens as a user would.
Public MustInherit Class 画面
    Implements IDisposable

    Protected ReadOnly F As Form1
    Protected ReadOnly フォルダ As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
    Protected ReadOnly ROMファイル As String = IO.Path.Combine(フォルダ, "cart.vb")
    Protected ReadOnly SRAMファイル As String = IO.Path.Combine(フォルダ, "cart.sav")
    Protected ReadOnly イメージ(&HFFFFF) As Byte
    Protected ReadOnly 予期しないダイアログ As New List(Of String)

    Private ReadOnly 答え As New Queue(Of Action(Of Form))
    Private WithEvents 監視 As New Timer With {.Interval = 50}
    Private 答えたダイアログ As Form

    Protected Sub New()
        IO.Directory.CreateDirectory(フォルダ)
        For i As Integer = 0 To イメージ.Length - 1
            イメージ(i) = CByte((i * 7 + (i >> 9)) And &HFF)
        Next
        カートリッジ("TELEROBOXER", "VTBJ")
        Environment.SetEnvironmentVariable("VB_CART_ROM", ROMファイル)
        Environment.SetEnvironmentVariable("VB_CART_SRAM", SRAMファイル)
        F = New Form1()
        F.Show()
    End Sub

    ' Writes the image with this header at &H7DE0 and &H7DFB of its last 32 Kbyte.
    Protected Sub カートリッジ(ByVal タイトル As String, ByVal 品番 As String)
        Dim ヘッダー As Integer = イメージ.Length - &H8000
        Text.Encoding.ASCII.GetBytes(タイトル.PadRight(20)).CopyTo(イメージ, ヘッダー + &H7DE0)
        Text.Encoding.ASCII.GetBytes(品番).CopyTo(イメージ, ヘッダー + &H7DFB)
        イメージ(ヘッダー + &H7FF0) = 0
        IO.File.WriteAllBytes(ROMファイル, イメージ)
    End Sub

    Protected Sub 接続して情報取得()
        F.PIC32接続_Menu.PerformClick()
        F.Button_ROM情報取得.PerformClick()
    End Sub

    Protected Function ログ() As String()
        Return F.ListView1.Items.Cast(Of ListViewItem).Select(Function(L) L.Text).ToArray()
    End Function

    ' The next dialogs that open are answered in this order.
    Protected Sub 答える(ByVal ParamArray 操作() As Action(Of Form))
        For Each A As Action(Of Form) In 操作
            答え.Enqueue(A)
        Next
        監視.Start()
    End Sub

    ' A file dialog: types the path into the file name box and presses Enter (its default button).
    Protected Shared Function ファイル名(ByVal パス As String) As Action(Of Form)
        Return Sub(D)
                   入力欄(D).Text = パス
                   D.AcceptButton.PerformClick()
               End Sub
    End Function

    ' A dialog's button, by its text.
    Protected Shared Function ボタン(ByVal 文字 As String) As Action(Of Form)
        Return Sub(D) 全部(D).OfType(Of Button).First(Function(B) B.Text = 文字).PerformClick()
    End Function

    Protected Shared Function 入力欄(ByVal D As Form) As Control
        Return 全部(D).First(Function(C) C.Focused)
    End Function

    Private Shared Function 全部(ByVal C As Control) As IEnumerable(Of Control)
        Return C.Controls.Cast(Of Control).SelectMany(Function(K) {K}.Concat(全部(K)))
    End Function

    Private Sub 監視_Tick(sender As Object, e As EventArgs) Handles 監視.Tick
        Dim 一番上 As Form = Application.OpenForms(Application.OpenForms.Count - 1)
        If 一番上 Is F OrElse 一番上 Is 答えたダイアログ OrElse Not 一番上.Visible Then Exit Sub
        答えたダイアログ = 一番上
        If 答え.Count = 0 Then
            予期しないダイアログ.Add(一番上.Text)
            一番上.Close()
        Else
            一番上.BeginInvoke(答え.Dequeue(), 一番上)     'after this tick, so that a dialog it opens is answered too
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        監視.Stop()
        F.Close()
        F.Dispose()
        IO.Directory.Delete(フォルダ, True)
        Assert.Empty(予期しないダイアログ)
        Assert.Empty(答え)
    End Sub
End Class
