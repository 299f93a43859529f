''' <summary>
''' Dialog whose Button1 stores TextBox1's text in sEzLand_TextCont and closes with result OK.
''' </summary>
Public Class EzLandCoordtrans

    'Button1 按一下的時候，保存文字並關閉表單。
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        sEzLand_TextCont = TextBox1.Text
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()  '將表單關閉。
    End Sub
End Class
