Public Class EzCal

    'EzCal 開啟時，載入公式與選項；面積選取之後立即計算。
    Private Sub EzCal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' What the last pick brought is added once, then cleared.
        TextBox1.Text = sEzCal_TextCont & sEzCal_SelectTextCont
        sEzCal_SelectTextCont = ""
        CheckBox1.Checked = bEzCal_PreWithAdd
        CheckBox2.Checked = bEzCal_FoLWithLF
        CheckBox3.Checked = bEzCal_GetRight
        CheckBox4.Checked = bEzCal_GetLeft
        CheckBox5.Checked = bEzCal_CalNumOnly
        CheckBox6.Checked = bEzCal_FoLWithEqu
        If bEzCal_ReCal Then
            TextBox2.Text = EzCal_StrVal(TextBox1.Text)
            bEzCal_ReCal = False
        End If
    End Sub

    'Button7 計算
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        TextBox2.Text = EzCal_StrVal(TextBox1.Text)
    End Sub

    'Button1 到 Button6 按一下的時候，保存公式與選項，回傳動作編號並關閉表單。
    Private Sub Button_Click(sender As Object, e As EventArgs) Handles Button1.Click, Button2.Click, Button3.Click, Button4.Click, Button5.Click, Button6.Click
        sEzCal_TextCont = TextBox1.Text
        bEzCal_PreWithAdd = CheckBox1.Checked
        bEzCal_FoLWithLF = CheckBox2.Checked
        bEzCal_GetRight = CheckBox3.Checked
        bEzCal_GetLeft = CheckBox4.Checked
        bEzCal_CalNumOnly = CheckBox5.Checked
        bEzCal_FoLWithEqu = CheckBox6.Checked
        ' Writing adds "=result" only when this is not empty.
        If bEzCal_FoLWithEqu Then
            sEzCal_CalText = EzCal_StrVal(TextBox1.Text)
        Else
            sEzCal_CalText = ""
        End If
        ' The numbers follow the cases of EzCal_Main.
        iEzCal_RtNum = Array.IndexOf(New Button() {Button1, Button2, Button3, Button4, Button5, Button6}, sender) + 1
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()  '將表單關閉。
    End Sub
End Class
