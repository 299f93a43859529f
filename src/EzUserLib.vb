' A category-based picture library form: forty category buttons, up to fifty picture slots for the
' current page, and a layer combo box that sets where an inserted item goes. On load it lays out
' the form, clears the pictures, reads the category names and puts them on the buttons. It then
' highlights the current category, shows the current page, selects a picture, fills the layer
' list, picks the insert layer and shows the insert scale. SwitchCat and main_sub repeat parts of
' this sequence. All selection state is held in shared globals rather than form fields:
' igEzUserLibCurCatNum, igEzUserLibCurPage and the igEzUserLibImage_Click_Now/Pre pair. Callers
' must set these before the display routines run, because those routines only read them.
Partial Public Class EzUserLib
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picture slots 46 to 50 are the highest indices Image_ClickChange handles; a selection index
    ''' above 50 matches no Case and leaves every slot's colour unchanged.
    ''' </summary>
    Friend WithEvents PictureBox46 As PictureBox
    Friend WithEvents PictureBox47 As PictureBox
    Friend WithEvents PictureBox48 As PictureBox
    Friend WithEvents PictureBox49 As PictureBox
    Friend WithEvents PictureBox50 As PictureBox
    ''' <summary>
    ''' Buttons 41 to 47 fall outside the 1 to 40 range that EzUserLib_WriteButtonCatName labels and
    ''' DispButtonColor recolours, so those routines never touch them.
    ''' </summary>
    Friend WithEvents Button41 As Button
    Friend WithEvents Button42 As Button
    Friend WithEvents Button43 As Button
    Friend WithEvents Button44 As Button
    Friend WithEvents Button45 As Button
    Friend WithEvents Button46 As Button
    Friend WithEvents Button47 As Button
    ''' <summary>
    ''' TextBox1 is overwritten with the current category name each time DispButtonColor runs;
    ''' TextBox2 displays igEzUserLibInsSca on load and in main_sub.
    ''' </summary>
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label1 As Label
    ''' <summary>
    ''' Holds the layer names filled by LayerComboSetting; InsLayerSetting sets its text to the
    ''' chosen insert layer and enables it only when bgEzUserLibInsLayMod is True.
    ''' </summary>
    Friend WithEvents ComboBox1 As ComboBox

    ''' <summary>
    ''' Resets the view after a category change, so igEzUserLibCurCatNum must already hold the new
    ''' category: DispButtonColor, TextBox1 and InsLayerSetting all read it. Paging restarts at page
    ''' 1 and the selection restarts at picture 1.
    ''' </summary>
    Private Sub SwitchCat()
        DispButtonColor()
        ClearImage()
        '---------------------------------設定目前的圖庫分頁----------------------
        igEzUserLibCurPage = 1
        '------------------------------顯示目前分類的縮圖--------------------------
        DispImage()
        ' Setting Now to 1 and Pre to 0 makes them differ, which forces Image_ClickChange past its
        ' guard so picture 1 is highlighted; Pre 0 matches no Case, so no slot is restored first.
        igEzUserLibImage_Click_Now = 1
        igEzUserLibImage_Click_Pre = 0
        Image_ClickChange()

        '--------------------------設定暫存檔裡的圖層及放入比例--------------------
        InsLayerSetting()
    End Sub

    ''' <summary>
    ''' Button n receives sgEzUserLibCatName(n) for n from 1 to 40, so element 0 is never used here.
    ''' The array must have an upper bound of at least 40, or the assignment for the highest missing
    ''' index throws.
    ''' </summary>
    Private Sub EzUserLib_WriteButtonCatName()
        Button1.Text = sgEzUserLibCatName(1)
        Button2.Text = sgEzUserLibCatName(2)
        Button3.Text = sgEzUserLibCatName(3)
        Button4.Text = sgEzUserLibCatName(4)
        Button5.Text = sgEzUserLibCatName(5)
        Button6.Text = sgEzUserLibCatName(6)
        Button7.Text = sgEzUserLibCatName(7)
        Button8.Text = sgEzUserLibCatName(8)
        Button9.Text = sgEzUserLibCatName(9)
        Button10.Text = sgEzUserLibCatName(10)

        Button11.Text = sgEzUserLibCatName(11)
        Button12.Text = sgEzUserLibCatName(12)
        Button13.Text = sgEzUserLibCatName(13)
        Button14.Text = sgEzUserLibCatName(14)
        Button15.Text = sgEzUserLibCatName(15)
        Button16.Text = sgEzUserLibCatName(16)
        Button17.Text = sgEzUserLibCatName(17)
        Button18.Text = sgEzUserLibCatName(18)
        Button19.Text = sgEzUserLibCatName(19)
        Button20.Text = sgEzUserLibCatName(20)

        Button21.Text = sgEzUserLibCatName(21)
        Button22.Text = sgEzUserLibCatName(22)
        Button23.Text = sgEzUserLibCatName(23)
        Button24.Text = sgEzUserLibCatName(24)
        Button25.Text = sgEzUserLibCatName(25)
        Button26.Text = sgEzUserLibCatName(26)
        Button27.Text = sgEzUserLibCatName(27)
        Button28.Text = sgEzUserLibCatName(28)
        Button29.Text = sgEzUserLibCatName(29)
        Button30.Text = sgEzUserLibCatName(30)

        Button31.Text = sgEzUserLibCatName(31)
        Button32.Text = sgEzUserLibCatName(32)
        Button33.Text = sgEzUserLibCatName(33)
        Button34.Text = sgEzUserLibCatName(34)
        Button35.Text = sgEzUserLibCatName(35)
        Button36.Text = sgEzUserLibCatName(36)
        Button37.Text = sgEzUserLibCatName(37)
        Button38.Text = sgEzUserLibCatName(38)
        Button39.Text = sgEzUserLibCatName(39)
        Button40.Text = sgEzUserLibCatName(40)
    End Sub

    ''' <summary>
    ''' A lighter refresh than the Load handler. It does not reread category names or redraw
    ''' pictures; it only re-applies the selection highlight, the button colours, the layer list,
    ''' the insert layer and the scale text.
    ''' </summary>
    Private Sub main_sub()
        Image_ClickChange()
        DispButtonColor()
        LayerComboSetting()
        InsLayerSetting()
        ' Assigns the scale value directly to Text, which relies on Visual Basic's implicit
        ' conversion to String; the Load handler uses ToString for the same field.
        TextBox2.Text = igEzUserLibInsSca
    End Sub

    ''' <summary>
    ''' The order matters here: category names are read before they are written to buttons, and the
    ''' buttons are labelled before DispButtonColor copies the current name into TextBox1. The layer
    ''' list is built before InsLayerSetting sets the combo text and enabled state.
    ''' </summary>
    Private Sub EzUserLib_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Layout_main()
        '----------------------------------清除所有圖片---------------------------
        ClearImage()

        '---------------------------------讀取目錄名稱----------------------------
        EzUserLib_ReadCatName()
        ' Must follow EzUserLib_ReadCatName, because it only copies whatever is currently in
        ' sgEzUserLibCatName onto the buttons.
        EzUserLib_WriteButtonCatName()
        ' Runs after the labels are set so that TextBox1 picks up the freshly read name of the
        ' current category.
        DispButtonColor()
        '----------------------------顯示圖庫(有讀取資料庫裡的資料)------------------------------------------------------
        DispImage()


        '----------------------------Image Click ---------------------------------
        Image_ClickChange()
        '-------------------------- Layer Combo--------------------------
        LayerComboSetting()
        '-------------------------- Setting InsLayer ---------------------
        InsLayerSetting()
        '--------------------------------顯示縮放比例-----------------------------------------------
        TextBox2.Text = igEzUserLibInsSca.ToString
    End Sub

    ''' <summary>
    ''' Chooses the insert layer and publishes it in the global sgEzUserLibInsLayer. It starts from
    ''' the drawing's active layer. When bgEzUserLibInsLayCtr is True and the current category's
    ''' trimmed default name is an existing layer, that name replaces it. Example: active layer "0",
    ''' default " WALL ", WALL exists, giving "WALL"; if WALL does not exist, the result stays "0".
    ''' </summary>
    Private Sub InsLayerSetting()
        sgEzUserLibInsLayer = Thisdrawing.ActiveLayer.Name
        Dim s As String
        ' With per-category control off, the active layer is kept and the code jumps straight to
        ' displaying it.
        If bgEzUserLibInsLayCtr = False Then GoTo MOD_MODE

        '------------------------------- 建立的圖層是否存在 -------------------------------
        s = Trim(sgEzUserLibInsLayer_Default(igEzUserLibCurCatNum))
        ' A default naming a layer that does not exist is ignored rather than created, so the
        ' active layer stays in effect.
        If EzUtility.vgEz_LayerIsExist(s) = False Then GoTo MOD_MODE

        sgEzUserLibInsLayer = s
' Both paths join here; sgEzUserLibInsLayer now holds either the active layer name or the
' validated category default.
MOD_MODE:
        ComboBox1.Text = sgEzUserLibInsLayer
        ' Whether the user may pick a different layer is controlled only by bgEzUserLibInsLayMod,
        ' independently of how the layer was chosen above.
        If bgEzUserLibInsLayMod = True Then
            ComboBox1.Enabled = True
        Else
            ComboBox1.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the layer list from scratch; clearing first means repeated calls from Load and
    ''' main_sub do not add duplicate entries.
    ''' </summary>
    Private Sub LayerComboSetting()

        Dim intCountLayer As Integer
        Dim oLayerNames As List(Of String)

        ComboBox1.Items.Clear()
        ' Get the existing LayerNames from the AutoCAD LayerTable
        oLayerNames = EzUtility.vgEz_GetLayerNames(0, 1)

        ' Copies the names in the order returned; for an empty list the loop bound is 0 To -1, so
        ' nothing is added and the combo stays empty.
        For intCountLayer = 0 To oLayerNames.Count - 1
            ComboBox1.Items.Add(oLayerNames(intCountLayer))
        Next
        oLayerNames = Nothing
    End Sub
    ''' <summary>
    ''' Paints all forty category buttons with the normal colour, then paints only the one matching
    ''' igEzUserLibCurCatNum with the active colour. Resetting every button first means no stale
    ''' highlight is left from a previous category. A category outside 1 to 40 leaves every button
    ''' normal.
    ''' </summary>
    Private Sub DispButtonColor()
        Button1.BackColor = LButtonColor_Normal
        Button2.BackColor = LButtonColor_Normal
        Button3.BackColor = LButtonColor_Normal
        Button4.BackColor = LButtonColor_Normal
        Button5.BackColor = LButtonColor_Normal
        Button6.BackColor = LButtonColor_Normal
        Button7.BackColor = LButtonColor_Normal
        Button8.BackColor = LButtonColor_Normal
        Button9.BackColor = LButtonColor_Normal
        Button10.BackColor = LButtonColor_Normal

        Button11.BackColor = LButtonColor_Normal
        Button12.BackColor = LButtonColor_Normal
        Button13.BackColor = LButtonColor_Normal
        Button14.BackColor = LButtonColor_Normal
        Button15.BackColor = LButtonColor_Normal
        Button16.BackColor = LButtonColor_Normal
        Button17.BackColor = LButtonColor_Normal
        Button18.BackColor = LButtonColor_Normal
        Button19.BackColor = LButtonColor_Normal
        Button20.BackColor = LButtonColor_Normal

        Button21.BackColor = LButtonColor_Normal
        Button22.BackColor = LButtonColor_Normal
        Button23.BackColor = LButtonColor_Normal
        Button24.BackColor = LButtonColor_Normal
        Button25.BackColor = LButtonColor_Normal
        Button26.BackColor = LButtonColor_Normal
        Button27.BackColor = LButtonColor_Normal
        Button28.BackColor = LButtonColor_Normal
        Button29.BackColor = LButtonColor_Normal
        Button30.BackColor = LButtonColor_Normal

        Button31.BackColor = LButtonColor_Normal
        Button32.BackColor = LButtonColor_Normal
        Button33.BackColor = LButtonColor_Normal
        Button34.BackColor = LButtonColor_Normal
        Button35.BackColor = LButtonColor_Normal
        Button36.BackColor = LButtonColor_Normal
        Button37.BackColor = LButtonColor_Normal
        Button38.BackColor = LButtonColor_Normal
        Button39.BackColor = LButtonColor_Normal
        Button40.BackColor = LButtonColor_Normal

        Select Case igEzUserLibCurCatNum
            Case 1
                Button1.BackColor = LButtonColor_Active
            Case 2
                Button2.BackColor = LButtonColor_Active
            Case 3
                Button3.BackColor = LButtonColor_Active
            Case 4
                Button4.BackColor = LButtonColor_Active
            Case 5
                Button5.BackColor = LButtonColor_Active
            Case 6
                Button6.BackColor = LButtonColor_Active
            Case 7
                Button7.BackColor = LButtonColor_Active
            Case 8
                Button8.BackColor = LButtonColor_Active
            Case 9
                Button9.BackColor = LButtonColor_Active
            Case 10
                Button10.BackColor = LButtonColor_Active

            Case 11
                Button11.BackColor = LButtonColor_Active
            Case 12
                Button12.BackColor = LButtonColor_Active
            Case 13
                Button13.BackColor = LButtonColor_Active
            Case 14
                Button14.BackColor = LButtonColor_Active
            Case 15
                Button15.BackColor = LButtonColor_Active
            Case 16
                Button16.BackColor = LButtonColor_Active
            Case 17
                Button17.BackColor = LButtonColor_Active
            Case 18
                Button18.BackColor = LButtonColor_Active
            Case 19
                Button19.BackColor = LButtonColor_Active
            Case 20
                Button20.BackColor = LButtonColor_Active

            Case 21
                Button21.BackColor = LButtonColor_Active
            Case 22
                Button22.BackColor = LButtonColor_Active
            Case 23
                Button23.BackColor = LButtonColor_Active
            Case 24
                Button24.BackColor = LButtonColor_Active
            Case 25
                Button25.BackColor = LButtonColor_Active
            Case 26
                Button26.BackColor = LButtonColor_Active
            Case 27
                Button27.BackColor = LButtonColor_Active
            Case 28
                Button28.BackColor = LButtonColor_Active
            Case 29
                Button29.BackColor = LButtonColor_Active
            Case 30
                Button30.BackColor = LButtonColor_Active

            Case 31
                Button31.BackColor = LButtonColor_Active
            Case 32
                Button32.BackColor = LButtonColor_Active
            Case 33
                Button33.BackColor = LButtonColor_Active
            Case 34
                Button34.BackColor = LButtonColor_Active
            Case 35
                Button35.BackColor = LButtonColor_Active
            Case 36
                Button36.BackColor = LButtonColor_Active
            Case 37
                Button37.BackColor = LButtonColor_Active
            Case 38
                Button38.BackColor = LButtonColor_Active
            Case 39
                Button39.BackColor = LButtonColor_Active
            Case 40
                Button40.BackColor = LButtonColor_Active
        End Select
        ' Indexes sgEzUserLibCatName with the current category even when no button matched, so the
        ' index must still lie within the array bounds.
        TextBox1.Text = sgEzUserLibCatName(igEzUserLibCurCatNum)
    End Sub
    ''' <summary>
    ''' The block number is the picture's position counted across all pages: (page - 1) *
    ''' iImageFunNum + the selected slot. For example, with iImageFunNum at 50, page 3 and slot 7
    ''' give 2 * 50 + 7 = 107. Integer operands are converted to text by the &amp; operator.
    ''' </summary>
    Private Sub Write_Title()
        Me.Text = "Ez 使用者資料庫 : " & sgEzUserLibCatName(igEzUserLibCurCatNum) & _
                  "        Page : " & igEzUserLibCurPage & _
                  "        Block : " & ((igEzUserLibCurPage - 1) * iImageFunNum) + (igEzUserLibImage_Click_Now)
    End Sub

    ''' <summary>
    ''' Moves the selection highlight by restoring the previously selected slot to LPictureColor and
    ''' painting the newly selected slot with LPictureColor_Black. The work is skipped when Pre
    ''' already equals Now, so repeated calls with the same selection do not repaint.
    ''' </summary>
    Private Sub Image_ClickChange()
        If igEzUserLibImage_Click_Pre <> igEzUserLibImage_Click_Now Then
            ' Pre is the slot highlighted last time; a value of 0, or any value outside 1 to 50,
            ' matches no Case, so nothing is restored.
            Select Case igEzUserLibImage_Click_Pre

                Case 1
                    PictureBox1.BackColor = LPictureColor
                Case 2
                    PictureBox2.BackColor = LPictureColor
                Case 3
                    PictureBox3.BackColor = LPictureColor
                Case 4
                    PictureBox4.BackColor = LPictureColor
                Case 5
                    PictureBox5.BackColor = LPictureColor

                Case 6
                    PictureBox6.BackColor = LPictureColor
                Case 7
                    PictureBox7.BackColor = LPictureColor
                Case 8
                    PictureBox8.BackColor = LPictureColor
                Case 9
                    PictureBox9.BackColor = LPictureColor
                Case 10
                    PictureBox10.BackColor = LPictureColor


                Case 11
                    PictureBox11.BackColor = LPictureColor
                Case 12
                    PictureBox12.BackColor = LPictureColor
                Case 13
                    PictureBox13.BackColor = LPictureColor
                Case 14
                    PictureBox14.BackColor = LPictureColor
                Case 15
                    PictureBox15.BackColor = LPictureColor
                Case 16
                    PictureBox16.BackColor = LPictureColor
                Case 17
                    PictureBox17.BackColor = LPictureColor
                Case 18
                    PictureBox18.BackColor = LPictureColor
                Case 19
                    PictureBox19.BackColor = LPictureColor
                Case 20
                    PictureBox20.BackColor = LPictureColor


                Case 21
                    PictureBox21.BackColor = LPictureColor
                Case 22
                    PictureBox22.BackColor = LPictureColor
                Case 23
                    PictureBox23.BackColor = LPictureColor
                Case 24
                    PictureBox24.BackColor = LPictureColor
                Case 25
                    PictureBox25.BackColor = LPictureColor
                Case 26
                    PictureBox26.BackColor = LPictureColor
                Case 27
                    PictureBox27.BackColor = LPictureColor
                Case 28
                    PictureBox28.BackColor = LPictureColor
                Case 29
                    PictureBox29.BackColor = LPictureColor
                Case 30
                    PictureBox30.BackColor = LPictureColor

                Case 31
                    PictureBox31.BackColor = LPictureColor
                Case 32
                    PictureBox32.BackColor = LPictureColor
                Case 33
                    PictureBox33.BackColor = LPictureColor
                Case 34
                    PictureBox34.BackColor = LPictureColor
                Case 35
                    PictureBox35.BackColor = LPictureColor
                Case 36
                    PictureBox36.BackColor = LPictureColor
                Case 37
                    PictureBox37.BackColor = LPictureColor
                Case 38
                    PictureBox38.BackColor = LPictureColor
                Case 39
                    PictureBox39.BackColor = LPictureColor
                Case 40
                    PictureBox40.BackColor = LPictureColor
                Case 41
                    PictureBox41.BackColor = LPictureColor
                Case 42
                    PictureBox42.BackColor = LPictureColor
                Case 43
                    PictureBox43.BackColor = LPictureColor
                Case 44
                    PictureBox44.BackColor = LPictureColor
                Case 45
                    PictureBox45.BackColor = LPictureColor

                Case 46
                    PictureBox46.BackColor = LPictureColor
                Case 47
                    PictureBox47.BackColor = LPictureColor
                Case 48
                    PictureBox48.BackColor = LPictureColor
                Case 49
                    PictureBox49.BackColor = LPictureColor
                Case 50
                    PictureBox50.BackColor = LPictureColor

            End Select

            ' Now must already hold the new slot number; an out-of-range value un-highlights the
            ' old slot without highlighting any new one.
            Select Case igEzUserLibImage_Click_Now
                Case 1
                    PictureBox1.BackColor = LPictureColor_Black
                Case 2
                    PictureBox2.BackColor = LPictureColor_Black
                Case 3
                    PictureBox3.BackColor = LPictureColor_Black
                Case 4
                    PictureBox4.BackColor = LPictureColor_Black
                Case 5
                    PictureBox5.BackColor = LPictureColor_Black

                Case 6
                    PictureBox6.BackColor = LPictureColor_Black
                Case 7
                    PictureBox7.BackColor = LPictureColor_Black
                Case 8
                    PictureBox8.BackColor = LPictureColor_Black
                Case 9
                    PictureBox9.BackColor = LPictureColor_Black
                Case 10
                    PictureBox10.BackColor = LPictureColor_Black


                Case 11
                    PictureBox11.BackColor = LPictureColor_Black
                Case 12
                    PictureBox12.BackColor = LPictureColor_Black
                Case 13
                    PictureBox13.BackColor = LPictureColor_Black
                Case 14
                    PictureBox14.BackColor = LPictureColor_Black
                Case 15
                    PictureBox15.BackColor = LPictureColor_Black
                Case 16
                    PictureBox16.BackColor = LPictureColor_Black
                Case 17
                    PictureBox17.BackColor = LPictureColor_Black
                Case 18
                    PictureBox18.BackColor = LPictureColor_Black
                Case 19
                    PictureBox19.BackColor = LPictureColor_Black
                Case 20
                    PictureBox20.BackColor = LPictureColor_Black


                Case 21
                    PictureBox21.BackColor = LPictureColor_Black
                Case 22
                    PictureBox22.BackColor = LPictureColor_Black
                Case 23
                    PictureBox23.BackColor = LPictureColor_Black
                Case 24
                    PictureBox24.BackColor = LPictureColor_Black
                Case 25
                    PictureBox25.BackColor = LPictureColor_Black
                Case 26
                    PictureBox26.BackColor = LPictureColor_Black
                Case 27
                    PictureBox27.BackColor = LPictureColor_Black
                Case 28
                    PictureBox28.BackColor = LPictureColor_Black
                Case 29
                    PictureBox29.BackColor = LPictureColor_Black
                Case 30
                    PictureBox30.BackColor = LPictureColor_Black

                Case 31
                    PictureBox31.BackColor = LPictureColor_Black
                Case 32
                    PictureBox32.BackColor = LPictureColor_Black
                Case 33
                    PictureBox33.BackColor = LPictureColor_Black
                Case 34
                    PictureBox34.BackColor = LPictureColor_Black
                Case 35
                    PictureBox35.BackColor = LPictureColor_Black
                Case 36
                    PictureBox36.BackColor = LPictureColor_Black
                Case 37
                    PictureBox37.BackColor = LPictureColor_Black
                Case 38
                    PictureBox38.BackColor = LPictureColor_Black
                Case 39
                    PictureBox39.BackColor = LPictureColor_Black
                Case 40
                    PictureBox40.BackColor = LPictureColor_Black
                Case 41
                    PictureBox41.BackColor = LPictureColor_Black
                Case 42
                    PictureBox42.BackColor = LPictureColor_Black
                Case 43
                    PictureBox43.BackColor = LPictureColor_Black
                Case 44
                    PictureBox44.BackColor = LPictureColor_Black
                Case 45
                    PictureBox45.BackColor = LPictureColor_Black

                Case 46
                    PictureBox46.BackColor = LPictureColor_Black
                Case 47
                    PictureBox47.BackColor = LPictureColor_Black
                Case 48
                    PictureBox48.BackColor = LPictureColor_Black
                Case 49
                    PictureBox49.BackColor = LPictureColor_Black
                Case 50
                    PictureBox50.BackColor = LPictureColor_Black
            End Select
            ' Recording Now as Pre is what lets the next call know which slot to restore, and
            ' makes further calls with an unchanged selection no-ops.
            igEzUserLibImage_Click_Pre = igEzUserLibImage_Click_Now
        End If
        ' Runs whether or not the highlight moved, so the title still updates when only the page
        ' or category changed.
        Write_Title()
    End Sub


End Class
