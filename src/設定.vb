''' <summary>
''' Mirrors two groups of boolean user settings, save-file naming (TITLE, ROMTITLE) and ROM dump
''' speed (低速, 中速, 高速), into radio buttons when the form loads, and writes them back when it closes.
''' Load checks the button of the first true flag in each group; closing sets the checked button's
''' flag true and clears its siblings.
''' </summary>
Public Class 設定
    Private Sub 設定_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '保存ファイル名の設定
        If (My.Settings.TITLE = True) Then
            RadioButton_TITLE.Checked = True 'タイトル
        ElseIf (My.Settings.ROMTITLE = True) Then
            RadioButton_ROMTITLE.Checked = True
        End If
        'ROM吸い出し設定
        If (My.Settings.ROM低速 = True) Then
            RadioButton_ROM低速.Checked = True
        ElseIf (My.Settings.ROM中速 = True) Then
            RadioButton_ROM中速.Checked = True
        ElseIf (My.Settings.ROM高速 = True) Then
            RadioButton_ROM高速.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' A group with no checked button leaves its settings untouched.
    ''' </summary>
    Private Sub 設定_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        '保存ファイル名の設定
        If (RadioButton_TITLE.Checked = True) Then
            My.Settings.TITLE = True
            My.Settings.ROMTITLE = False
        ElseIf (RadioButton_ROMTITLE.Checked = True) Then
            My.Settings.TITLE = False
            My.Settings.ROMTITLE = True
        End If
        'ROM吸い出し設定
        If (RadioButton_ROM低速.Checked = True) Then
            ' Clearing the other two keeps only one speed flag true, so the next load's ElseIf
            ' order does not matter.
            My.Settings.ROM低速 = True
            My.Settings.ROM中速 = False
            My.Settings.ROM高速 = False
        ElseIf (RadioButton_ROM中速.Checked = True) Then
            My.Settings.ROM低速 = False
            My.Settings.ROM中速 = True
            My.Settings.ROM高速 = False
        ElseIf (RadioButton_ROM高速.Checked = True) Then
            My.Settings.ROM低速 = False
            My.Settings.ROM中速 = False
            My.Settings.ROM高速 = True
        End If
    End Sub
End Class
