Partial Public Class EzUserLib
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Equals 38, so PictureBox38 reports slot 38 like its neighbours; changing this value changes
    ''' which library file that box inserts.
    ''' </summary>
    Private Const iImage_Top_1Row As Integer = 38
    Private Const iImage_Top_2Row As Integer = 70
    Private Const iImage_Top_3Row As Integer = 102
    Private Const iImage_Top_4Row As Integer = 132
    Private Const iImage_Hight As Integer = 72
    Private Const iPictureBoxHigh As Integer = 66
    Private Const iButtonsVerGap As Integer = 6
    ''' <summary>
    ''' The form heights that fit the bottom row under two, three and four rows of category buttons.
    ''' The designer's form, with four rows, is 561 high.
    ''' </summary>
    Private Const iEzUserLibHeigh_2 As Integer = 499
    Private Const iEzUserLibHeigh_3 As Integer = 531
    Private Const iEzUserLibHeigh_4 As Integer = 561

    Private ReadOnly LPictureColor As Color = Color.White
    Private ReadOnly LPictureColor_Black As Color = Color.Black
    Private ReadOnly LButtonColor_Normal As Color = SystemColors.Control
    Private ReadOnly LButtonColor_Active As Color = Color.LightSkyBlue

    ''' <summary>
    ''' Each double-click stores its slot on the current page. The file number is (page - 1) * 50 +
    ''' slot, so slot 29 on page 2 opens entry 79.
    ''' </summary>
    Private Sub PictureBox29_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox29.DoubleClick
        igEzUserLibImage_Click_Now = 29
        InsBlcok()
    End Sub

    Private Sub PictureBox30_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox30.DoubleClick
        igEzUserLibImage_Click_Now = 30
        InsBlcok()
    End Sub

    Private Sub PictureBox31_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox31.DoubleClick
        igEzUserLibImage_Click_Now = 31
        InsBlcok()
    End Sub

    Private Sub PictureBox32_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox32.DoubleClick
        igEzUserLibImage_Click_Now = 32
        InsBlcok()
    End Sub

    Private Sub PictureBox33_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox33.DoubleClick
        igEzUserLibImage_Click_Now = 33
        InsBlcok()
    End Sub

    Private Sub PictureBox34_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox34.DoubleClick
        igEzUserLibImage_Click_Now = 34
        InsBlcok()
    End Sub

    Private Sub PictureBox35_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox35.DoubleClick
        igEzUserLibImage_Click_Now = 35
        InsBlcok()
    End Sub

    Private Sub PictureBox36_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox36.DoubleClick
        igEzUserLibImage_Click_Now = 36
        InsBlcok()
    End Sub

    Private Sub PictureBox37_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox37.DoubleClick
        igEzUserLibImage_Click_Now = 37
        InsBlcok()
    End Sub

    Private Sub PictureBox38_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox38.DoubleClick
        igEzUserLibImage_Click_Now = iImage_Top_1Row
        InsBlcok()
    End Sub

    Private Sub PictureBox39_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox39.DoubleClick
        igEzUserLibImage_Click_Now = 39
        InsBlcok()
    End Sub

    Private Sub PictureBox40_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox40.DoubleClick
        igEzUserLibImage_Click_Now = 40
        InsBlcok()
    End Sub

    Private Sub PictureBox41_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox41.DoubleClick
        igEzUserLibImage_Click_Now = 41
        InsBlcok()
    End Sub

    Private Sub PictureBox42_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox42.DoubleClick
        igEzUserLibImage_Click_Now = 42
        InsBlcok()
    End Sub

    Private Sub PictureBox43_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox43.DoubleClick
        igEzUserLibImage_Click_Now = 43
        InsBlcok()
    End Sub

    Private Sub PictureBox44_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox44.DoubleClick
        igEzUserLibImage_Click_Now = 44
        InsBlcok()
    End Sub

    Private Sub PictureBox45_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox45.DoubleClick
        igEzUserLibImage_Click_Now = 45
        InsBlcok()
    End Sub

    Private Sub PictureBox46_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox46.DoubleClick
        igEzUserLibImage_Click_Now = 46
        InsBlcok()
    End Sub

    Private Sub PictureBox47_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox47.DoubleClick
        igEzUserLibImage_Click_Now = 47
        InsBlcok()
    End Sub

    Private Sub PictureBox48_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox48.DoubleClick
        igEzUserLibImage_Click_Now = 48
        InsBlcok()
    End Sub

    Private Sub PictureBox49_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox49.DoubleClick
        igEzUserLibImage_Click_Now = 49
        InsBlcok()
    End Sub

    Private Sub PictureBox50_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox50.DoubleClick
        igEzUserLibImage_Click_Now = 50
        InsBlcok()
    End Sub

    ''' <summary>
    ''' Selection 2 makes the main loop run EzUserLib_MkImage after this form closes. The result
    ''' must be OK, because Cancel ends the loop.
    ''' </summary>
    Private Sub Button46_Click(sender As System.Object, e As System.EventArgs) Handles Button46.Click
        igFormSelNum = 2
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' A blank name leaves the current category name unchanged. Selection 3 then rewrites all 40
    ''' names to the category file.
    ''' </summary>
    Private Sub Button44_Click(sender As System.Object, e As System.EventArgs) Handles Button44.Click
        igFormSelNum = 3
        If TextBox1.Text <> "" Then
            sgEzUserLibCatName(igEzUserLibCurCatNum) = TextBox1.Text
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button45_Click(sender As System.Object, e As System.EventArgs) Handles Button45.Click
        sgEzUserLibInsLayer = ComboBox1.Text
        ' A negative entry keeps the previous scale. CInt rounds fractions to the nearest integer,
        ' so 1.6 becomes 2.
        If Val(TextBox2.Text) >= 0 Then
            igEzUserLibInsSca = CInt(Val(TextBox2.Text))
        End If
        igFormSelNum = 4
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' The caller must set igEzUserLibImage_Click_Now first. The insert reads that slot only after
    ''' this form has closed.
    ''' </summary>
    Private Sub InsBlcok()
        sgEzUserLibInsLayer = ComboBox1.Text
        If Val(TextBox2.Text) >= 0 Then
            igEzUserLibInsSca = CInt(Val(TextBox2.Text))
        End If
        igFormSelNum = 4
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
