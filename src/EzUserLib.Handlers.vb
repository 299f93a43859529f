Partial Public Class EzUserLib
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The four row tops step by 32, 32 and then 30 pixels: 38 to 70, 70 to 102, and 102 to 132.
    ''' </summary>
    Private Const iImage_Top_1Row As Integer = 38
    Private Const iImage_Top_2Row As Integer = 70
    Private Const iImage_Top_3Row As Integer = 102
    Private Const iImage_Top_4Row As Integer = 132
    ''' <summary>
    ''' A thumbnail is 66 high. With the 6-pixel gap, items stacked by these two values have top
    ''' edges 72 pixels apart.
    ''' </summary>
    Private Const iPictureBoxHigh As Integer = 66
    Private Const iButtonsVerGap As Integer = 6
    ''' <summary>
    ''' The form heights that fit the bottom row under two, three and four rows of category buttons.
    ''' The designer's form, with four rows, is 561 high.
    ''' </summary>
    Private Const iEzUserLibHeigh_2 As Integer = 499
    ''' <summary>
    ''' 531 is 32 above 499, the same step as from row 2 (70) to row 3 (102).
    ''' </summary>
    Private Const iEzUserLibHeigh_3 As Integer = 531
    ''' <summary>
    ''' 561 is 30 above 531, the step from row 3 (102) to row 4 (132). So each added row of buttons
    ''' adds exactly its own row spacing to the form height.
    ''' </summary>
    Private Const iEzUserLibHeigh_4 As Integer = 561

    ''' <summary>
    ''' These colors are ReadOnly fields rather than Const because Color is a structure, and Visual
    ''' Basic allows Const only for primitive types, strings and enums.
    ''' </summary>
    Private ReadOnly LPictureColor As Color = Color.White
    Private ReadOnly LPictureColor_Black As Color = Color.Black
    ''' <summary>
    ''' SystemColors.Control follows the user's Windows color scheme. It is read when the form
    ''' instance is created, while LightSkyBlue is fixed.
    ''' </summary>
    Private ReadOnly LButtonColor_Normal As Color = SystemColors.Control
    Private ReadOnly LButtonColor_Active As Color = Color.LightSkyBlue

    ''' <summary>
    ''' The designer's file has no DesignerGenerated attribute, so the compiler writes no constructor
    ''' that builds the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' A category button shows that category from its first page.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' SwitchCat takes no argument and works from the shared igEzUserLibCurCatNum. The number
        ' must be stored before the call, or SwitchCat would act on the previously chosen
        ' category.
        igEzUserLibCurCatNum = 1
        SwitchCat()
    End Sub

    ''' <summary>
    ''' Buttons 1 to 40 differ only in the number they store, and each number matches the button's
    ''' own number. A handler whose number did not match its button would select a different
    ''' category from the one the user clicked.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        igEzUserLibCurCatNum = 2
        SwitchCat()
    End Sub

    ''' <summary>
    ''' Handles binds this method to the click through the WithEvents field Button3, so no
    ''' AddHandler call is needed. Renaming the control in the designer means this clause must be
    ''' renamed with it.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        igEzUserLibCurCatNum = 3
        SwitchCat()
    End Sub

    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        igEzUserLibCurCatNum = 4
        SwitchCat()
    End Sub

    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        igEzUserLibCurCatNum = 5
        SwitchCat()
    End Sub

    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        igEzUserLibCurCatNum = 6
        SwitchCat()
    End Sub

    Private Sub Button7_Click(sender As System.Object, e As System.EventArgs) Handles Button7.Click
        igEzUserLibCurCatNum = 7
        SwitchCat()
    End Sub

    Private Sub Button8_Click(sender As System.Object, e As System.EventArgs) Handles Button8.Click
        igEzUserLibCurCatNum = 8
        SwitchCat()
    End Sub

    Private Sub Button9_Click(sender As System.Object, e As System.EventArgs) Handles Button9.Click
        igEzUserLibCurCatNum = 9
        SwitchCat()
    End Sub

    Private Sub Button10_Click(sender As System.Object, e As System.EventArgs) Handles Button10.Click
        igEzUserLibCurCatNum = 10
        SwitchCat()
    End Sub

    Private Sub Button11_Click(sender As System.Object, e As System.EventArgs) Handles Button11.Click
        igEzUserLibCurCatNum = 11
        SwitchCat()
    End Sub

    Private Sub Button12_Click(sender As System.Object, e As System.EventArgs) Handles Button12.Click
        igEzUserLibCurCatNum = 12
        SwitchCat()
    End Sub

    Private Sub Button13_Click(sender As System.Object, e As System.EventArgs) Handles Button13.Click
        igEzUserLibCurCatNum = 13
        SwitchCat()
    End Sub

    ''' <summary>
    ''' A category button changes only the category number in this handler. The page number and the
    ''' selected slot are not assigned here.
    ''' </summary>
    Private Sub Button14_Click(sender As System.Object, e As System.EventArgs) Handles Button14.Click
        igEzUserLibCurCatNum = 14
        SwitchCat()
    End Sub

    Private Sub Button15_Click(sender As System.Object, e As System.EventArgs) Handles Button15.Click
        igEzUserLibCurCatNum = 15
        SwitchCat()
    End Sub

    Private Sub Button16_Click(sender As System.Object, e As System.EventArgs) Handles Button16.Click
        igEzUserLibCurCatNum = 16
        SwitchCat()
    End Sub

    Private Sub Button17_Click(sender As System.Object, e As System.EventArgs) Handles Button17.Click
        igEzUserLibCurCatNum = 17
        SwitchCat()
    End Sub

    Private Sub Button18_Click(sender As System.Object, e As System.EventArgs) Handles Button18.Click
        igEzUserLibCurCatNum = 18
        SwitchCat()
    End Sub

    Private Sub Button19_Click(sender As System.Object, e As System.EventArgs) Handles Button19.Click
        igEzUserLibCurCatNum = 19
        SwitchCat()
    End Sub

    Private Sub Button20_Click(sender As System.Object, e As System.EventArgs) Handles Button20.Click
        igEzUserLibCurCatNum = 20
        SwitchCat()
    End Sub

    Private Sub Button21_Click(sender As System.Object, e As System.EventArgs) Handles Button21.Click
        igEzUserLibCurCatNum = 21
        SwitchCat()
    End Sub

    Private Sub Button22_Click(sender As System.Object, e As System.EventArgs) Handles Button22.Click
        igEzUserLibCurCatNum = 22
        SwitchCat()
    End Sub

    Private Sub Button23_Click(sender As System.Object, e As System.EventArgs) Handles Button23.Click
        igEzUserLibCurCatNum = 23
        SwitchCat()
    End Sub

    ''' <summary>
    ''' Every category handler stores into the same field, so only the last category button clicked
    ''' counts. Clicking the same button twice stores the same number again and runs SwitchCat
    ''' again.
    ''' </summary>
    Private Sub Button24_Click(sender As System.Object, e As System.EventArgs) Handles Button24.Click
        igEzUserLibCurCatNum = 24
        SwitchCat()
    End Sub

    Private Sub Button25_Click(sender As System.Object, e As System.EventArgs) Handles Button25.Click
        igEzUserLibCurCatNum = 25
        SwitchCat()
    End Sub

    Private Sub Button26_Click(sender As System.Object, e As System.EventArgs) Handles Button26.Click
        igEzUserLibCurCatNum = 26
        SwitchCat()
    End Sub

    Private Sub Button27_Click(sender As System.Object, e As System.EventArgs) Handles Button27.Click
        igEzUserLibCurCatNum = 27
        SwitchCat()
    End Sub

    Private Sub Button28_Click(sender As System.Object, e As System.EventArgs) Handles Button28.Click
        igEzUserLibCurCatNum = 28
        SwitchCat()
    End Sub

    Private Sub Button29_Click(sender As System.Object, e As System.EventArgs) Handles Button29.Click
        igEzUserLibCurCatNum = 29
        SwitchCat()
    End Sub

    Private Sub Button30_Click(sender As System.Object, e As System.EventArgs) Handles Button30.Click
        igEzUserLibCurCatNum = 30
        SwitchCat()
    End Sub

    Private Sub Button31_Click(sender As System.Object, e As System.EventArgs) Handles Button31.Click
        igEzUserLibCurCatNum = 31
        SwitchCat()
    End Sub

    Private Sub Button32_Click(sender As System.Object, e As System.EventArgs) Handles Button32.Click
        igEzUserLibCurCatNum = 32
        SwitchCat()
    End Sub

    Private Sub Button33_Click(sender As System.Object, e As System.EventArgs) Handles Button33.Click
        igEzUserLibCurCatNum = 33
        SwitchCat()
    End Sub

    Private Sub Button34_Click(sender As System.Object, e As System.EventArgs) Handles Button34.Click
        igEzUserLibCurCatNum = 34
        SwitchCat()
    End Sub

    Private Sub Button35_Click(sender As System.Object, e As System.EventArgs) Handles Button35.Click
        igEzUserLibCurCatNum = 35
        SwitchCat()
    End Sub

    Private Sub Button36_Click(sender As System.Object, e As System.EventArgs) Handles Button36.Click
        igEzUserLibCurCatNum = 36
        SwitchCat()
    End Sub

    Private Sub Button37_Click(sender As System.Object, e As System.EventArgs) Handles Button37.Click
        igEzUserLibCurCatNum = 37
        SwitchCat()
    End Sub

    Private Sub Button38_Click(sender As System.Object, e As System.EventArgs) Handles Button38.Click
        igEzUserLibCurCatNum = 38
        SwitchCat()
    End Sub

    Private Sub Button39_Click(sender As System.Object, e As System.EventArgs) Handles Button39.Click
        igEzUserLibCurCatNum = 39
        SwitchCat()
    End Sub

    ''' <summary>
    ''' Button40 stores 40, the highest category number any handler here produces. Button41 and
    ''' above are paging and action buttons, not categories.
    ''' </summary>
    Private Sub Button40_Click(sender As System.Object, e As System.EventArgs) Handles Button40.Click
        igEzUserLibCurCatNum = 40
        SwitchCat()
    End Sub

    ''' <summary>
    ''' Image_ClickChange also takes no argument and reads igEzUserLibImage_Click_Now, so the slot
    ''' is stored first. Slots run from 1 to 50, one per PictureBox.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox1.Click
        igEzUserLibImage_Click_Now = 1
        Image_ClickChange()
    End Sub

    Private Sub PictureBox2_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox2.Click
        igEzUserLibImage_Click_Now = 2
        Image_ClickChange()
    End Sub

    Private Sub PictureBox3_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox3.Click
        igEzUserLibImage_Click_Now = 3
        Image_ClickChange()
    End Sub

    Private Sub PictureBox4_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox4.Click
        igEzUserLibImage_Click_Now = 4
        Image_ClickChange()
    End Sub

    Private Sub PictureBox5_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox5.Click
        igEzUserLibImage_Click_Now = 5
        Image_ClickChange()
    End Sub

    Private Sub PictureBox6_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox6.Click
        igEzUserLibImage_Click_Now = 6
        Image_ClickChange()
    End Sub

    Private Sub PictureBox7_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox7.Click
        igEzUserLibImage_Click_Now = 7
        Image_ClickChange()
    End Sub

    Private Sub PictureBox8_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox8.Click
        igEzUserLibImage_Click_Now = 8
        Image_ClickChange()
    End Sub

    Private Sub PictureBox9_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox9.Click
        igEzUserLibImage_Click_Now = 9
        Image_ClickChange()
    End Sub

    ''' <summary>
    ''' Each picture box stores only its place on the screen, not a page. The page is held
    ''' separately in igEzUserLibCurPage, which these Click handlers never assign.
    ''' </summary>
    Private Sub PictureBox10_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox10.Click
        igEzUserLibImage_Click_Now = 10
        Image_ClickChange()
    End Sub

    Private Sub PictureBox11_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox11.Click
        igEzUserLibImage_Click_Now = 11
        Image_ClickChange()
    End Sub

    Private Sub PictureBox12_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox12.Click
        igEzUserLibImage_Click_Now = 12
        Image_ClickChange()
    End Sub

    Private Sub PictureBox13_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox13.Click
        igEzUserLibImage_Click_Now = 13
        Image_ClickChange()
    End Sub

    ''' <summary>
    ''' Nothing in these Click handlers closes the form or sets igFormSelNum. Only the double-click
    ''' path, through InsBlock, and Buttons 44 to 47 end the form with a selection.
    ''' </summary>
    Private Sub PictureBox14_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox14.Click
        igEzUserLibImage_Click_Now = 14
        Image_ClickChange()
    End Sub

    Private Sub PictureBox15_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox15.Click
        igEzUserLibImage_Click_Now = 15
        Image_ClickChange()
    End Sub

    Private Sub PictureBox16_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox16.Click
        igEzUserLibImage_Click_Now = 16
        Image_ClickChange()
    End Sub

    Private Sub PictureBox17_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox17.Click
        igEzUserLibImage_Click_Now = 17
        Image_ClickChange()
    End Sub

    Private Sub PictureBox18_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox18.Click
        igEzUserLibImage_Click_Now = 18
        Image_ClickChange()
    End Sub

    Private Sub PictureBox19_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox19.Click
        igEzUserLibImage_Click_Now = 19
        Image_ClickChange()
    End Sub

    Private Sub PictureBox20_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox20.Click
        igEzUserLibImage_Click_Now = 20
        Image_ClickChange()
    End Sub

    Private Sub PictureBox21_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox21.Click
        igEzUserLibImage_Click_Now = 21
        Image_ClickChange()
    End Sub

    Private Sub PictureBox22_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox22.Click
        igEzUserLibImage_Click_Now = 22
        Image_ClickChange()
    End Sub

    Private Sub PictureBox23_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox23.Click
        igEzUserLibImage_Click_Now = 23
        Image_ClickChange()
    End Sub

    Private Sub PictureBox24_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox24.Click
        igEzUserLibImage_Click_Now = 24
        Image_ClickChange()
    End Sub

    Private Sub PictureBox25_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox25.Click
        igEzUserLibImage_Click_Now = 25
        Image_ClickChange()
    End Sub

    Private Sub PictureBox26_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox26.Click
        igEzUserLibImage_Click_Now = 26
        Image_ClickChange()
    End Sub

    Private Sub PictureBox27_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox27.Click
        igEzUserLibImage_Click_Now = 27
        Image_ClickChange()
    End Sub

    Private Sub PictureBox28_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox28.Click
        igEzUserLibImage_Click_Now = 28
        Image_ClickChange()
    End Sub

    Private Sub PictureBox29_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox29.Click
        igEzUserLibImage_Click_Now = 29
        Image_ClickChange()
    End Sub

    Private Sub PictureBox30_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox30.Click
        igEzUserLibImage_Click_Now = 30
        Image_ClickChange()
    End Sub

    Private Sub PictureBox31_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox31.Click
        igEzUserLibImage_Click_Now = 31
        Image_ClickChange()
    End Sub

    Private Sub PictureBox32_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox32.Click
        igEzUserLibImage_Click_Now = 32
        Image_ClickChange()
    End Sub

    Private Sub PictureBox33_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox33.Click
        igEzUserLibImage_Click_Now = 33
        Image_ClickChange()
    End Sub

    ''' <summary>
    ''' The slot number belongs to the control, not its position. It matches the digits in the
    ''' PictureBox name, so moving a box in the designer leaves its slot number unchanged.
    ''' </summary>
    Private Sub PictureBox34_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox34.Click
        igEzUserLibImage_Click_Now = 34
        Image_ClickChange()
    End Sub

    Private Sub PictureBox35_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox35.Click
        igEzUserLibImage_Click_Now = 35
        Image_ClickChange()
    End Sub

    Private Sub PictureBox36_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox36.Click
        igEzUserLibImage_Click_Now = 36
        Image_ClickChange()
    End Sub

    Private Sub PictureBox37_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox37.Click
        igEzUserLibImage_Click_Now = 37
        Image_ClickChange()
    End Sub

    Private Sub PictureBox38_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox38.Click
        igEzUserLibImage_Click_Now = 38
        Image_ClickChange()
    End Sub

    Private Sub PictureBox39_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox39.Click
        igEzUserLibImage_Click_Now = 39
        Image_ClickChange()
    End Sub

    Private Sub PictureBox40_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox40.Click
        igEzUserLibImage_Click_Now = 40
        Image_ClickChange()
    End Sub

    Private Sub PictureBox41_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox41.Click
        igEzUserLibImage_Click_Now = 41
        Image_ClickChange()
    End Sub

    Private Sub PictureBox42_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox42.Click
        igEzUserLibImage_Click_Now = 42
        Image_ClickChange()
    End Sub

    Private Sub PictureBox43_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox43.Click
        igEzUserLibImage_Click_Now = 43
        Image_ClickChange()
    End Sub

    Private Sub PictureBox44_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox44.Click
        igEzUserLibImage_Click_Now = 44
        Image_ClickChange()
    End Sub

    Private Sub PictureBox45_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox45.Click
        igEzUserLibImage_Click_Now = 45
        Image_ClickChange()
    End Sub

    Private Sub PictureBox46_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox46.Click
        igEzUserLibImage_Click_Now = 46
        Image_ClickChange()
    End Sub

    Private Sub PictureBox47_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox47.Click
        igEzUserLibImage_Click_Now = 47
        Image_ClickChange()
    End Sub

    Private Sub PictureBox48_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox48.Click
        igEzUserLibImage_Click_Now = 48
        Image_ClickChange()
    End Sub

    Private Sub PictureBox49_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox49.Click
        igEzUserLibImage_Click_Now = 49
        Image_ClickChange()
    End Sub

    ''' <summary>
    ''' PictureBox50 stores 50, the largest slot. Button41 and Button42 change the page without
    ''' changing this slot.
    ''' </summary>
    Private Sub PictureBox50_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox50.Click
        igEzUserLibImage_Click_Now = 50
        Image_ClickChange()
    End Sub

    ''' <summary>
    ''' In Windows Forms a double-click raises Click first. So PictureBox1_Click has already stored
    ''' 1 and run Image_ClickChange before this handler stores 1 again and calls InsBlock.
    ''' </summary>
    Private Sub PictureBox1_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox1.DoubleClick
        igEzUserLibImage_Click_Now = 1
        InsBlock()
    End Sub

    ''' <summary>
    ''' The slot is stored again here because InsBlock never sets igEzUserLibImage_Click_Now itself.
    ''' The insert therefore does not depend on the Click handler having run.
    ''' </summary>
    Private Sub PictureBox2_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox2.DoubleClick
        igEzUserLibImage_Click_Now = 2
        InsBlock()
    End Sub

    Private Sub PictureBox3_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox3.DoubleClick
        igEzUserLibImage_Click_Now = 3
        InsBlock()
    End Sub

    Private Sub PictureBox4_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox4.DoubleClick
        igEzUserLibImage_Click_Now = 4
        InsBlock()
    End Sub

    Private Sub PictureBox5_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox5.DoubleClick
        igEzUserLibImage_Click_Now = 5
        InsBlock()
    End Sub

    Private Sub PictureBox6_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox6.DoubleClick
        igEzUserLibImage_Click_Now = 6
        InsBlock()
    End Sub

    Private Sub PictureBox7_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox7.DoubleClick
        igEzUserLibImage_Click_Now = 7
        InsBlock()
    End Sub

    Private Sub PictureBox8_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox8.DoubleClick
        igEzUserLibImage_Click_Now = 8
        InsBlock()
    End Sub

    Private Sub PictureBox9_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox9.DoubleClick
        igEzUserLibImage_Click_Now = 9
        InsBlock()
    End Sub

    Private Sub PictureBox10_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox10.DoubleClick
        igEzUserLibImage_Click_Now = 10
        InsBlock()
    End Sub

    Private Sub PictureBox11_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox11.DoubleClick
        igEzUserLibImage_Click_Now = 11
        InsBlock()
    End Sub

    Private Sub PictureBox12_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox12.DoubleClick
        igEzUserLibImage_Click_Now = 12
        InsBlock()
    End Sub

    Private Sub PictureBox13_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox13.DoubleClick
        igEzUserLibImage_Click_Now = 13
        InsBlock()
    End Sub

    ''' <summary>
    ''' A box's Click and DoubleClick handlers store the same number. If they differed, the slot
    ''' Image_ClickChange ran with and the slot InsBlock closes the form with would not match.
    ''' </summary>
    Private Sub PictureBox14_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox14.DoubleClick
        igEzUserLibImage_Click_Now = 14
        InsBlock()
    End Sub

    Private Sub PictureBox15_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox15.DoubleClick
        igEzUserLibImage_Click_Now = 15
        InsBlock()
    End Sub

    Private Sub PictureBox16_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox16.DoubleClick
        igEzUserLibImage_Click_Now = 16
        InsBlock()
    End Sub

    Private Sub PictureBox17_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox17.DoubleClick
        igEzUserLibImage_Click_Now = 17
        InsBlock()
    End Sub

    Private Sub PictureBox18_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox18.DoubleClick
        igEzUserLibImage_Click_Now = 18
        InsBlock()
    End Sub

    Private Sub PictureBox19_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox19.DoubleClick
        igEzUserLibImage_Click_Now = 19
        InsBlock()
    End Sub

    Private Sub PictureBox20_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox20.DoubleClick
        igEzUserLibImage_Click_Now = 20
        InsBlock()
    End Sub

    Private Sub PictureBox21_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox21.DoubleClick
        igEzUserLibImage_Click_Now = 21
        InsBlock()
    End Sub

    Private Sub PictureBox22_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox22.DoubleClick
        igEzUserLibImage_Click_Now = 22
        InsBlock()
    End Sub

    Private Sub PictureBox23_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox23.DoubleClick
        igEzUserLibImage_Click_Now = 23
        InsBlock()
    End Sub

    Private Sub PictureBox24_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox24.DoubleClick
        igEzUserLibImage_Click_Now = 24
        InsBlock()
    End Sub

    Private Sub PictureBox25_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox25.DoubleClick
        igEzUserLibImage_Click_Now = 25
        InsBlock()
    End Sub

    Private Sub PictureBox26_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox26.DoubleClick
        igEzUserLibImage_Click_Now = 26
        InsBlock()
    End Sub

    Private Sub PictureBox27_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox27.DoubleClick
        igEzUserLibImage_Click_Now = 27
        InsBlock()
    End Sub

    Private Sub PictureBox28_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox28.DoubleClick
        igEzUserLibImage_Click_Now = 28
        InsBlock()
    End Sub

    ''' <summary>
    ''' Each double-click stores its slot on the current page. The file number is (page - 1) * 50 +
    ''' slot, so slot 29 on page 2 opens entry 79.
    ''' </summary>
    Private Sub PictureBox29_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox29.DoubleClick
        ' InsBlock closes this form, so this assignment is the last write to
        ' igEzUserLibImage_Click_Now made from the form.
        igEzUserLibImage_Click_Now = 29
        InsBlock()
    End Sub

    Private Sub PictureBox30_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox30.DoubleClick
        igEzUserLibImage_Click_Now = 30
        InsBlock()
    End Sub

    Private Sub PictureBox31_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox31.DoubleClick
        igEzUserLibImage_Click_Now = 31
        InsBlock()
    End Sub

    Private Sub PictureBox32_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox32.DoubleClick
        igEzUserLibImage_Click_Now = 32
        InsBlock()
    End Sub

    Private Sub PictureBox33_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox33.DoubleClick
        igEzUserLibImage_Click_Now = 33
        InsBlock()
    End Sub

    Private Sub PictureBox34_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox34.DoubleClick
        igEzUserLibImage_Click_Now = 34
        InsBlock()
    End Sub

    Private Sub PictureBox35_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox35.DoubleClick
        igEzUserLibImage_Click_Now = 35
        InsBlock()
    End Sub

    Private Sub PictureBox36_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox36.DoubleClick
        igEzUserLibImage_Click_Now = 36
        InsBlock()
    End Sub

    Private Sub PictureBox37_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox37.DoubleClick
        igEzUserLibImage_Click_Now = 37
        InsBlock()
    End Sub

    Private Sub PictureBox38_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox38.DoubleClick
        igEzUserLibImage_Click_Now = 38
        InsBlock()
    End Sub

    Private Sub PictureBox39_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox39.DoubleClick
        igEzUserLibImage_Click_Now = 39
        InsBlock()
    End Sub

    Private Sub PictureBox40_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox40.DoubleClick
        igEzUserLibImage_Click_Now = 40
        InsBlock()
    End Sub

    Private Sub PictureBox41_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox41.DoubleClick
        igEzUserLibImage_Click_Now = 41
        InsBlock()
    End Sub

    Private Sub PictureBox42_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox42.DoubleClick
        igEzUserLibImage_Click_Now = 42
        InsBlock()
    End Sub

    Private Sub PictureBox43_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox43.DoubleClick
        igEzUserLibImage_Click_Now = 43
        InsBlock()
    End Sub

    Private Sub PictureBox44_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox44.DoubleClick
        igEzUserLibImage_Click_Now = 44
        InsBlock()
    End Sub

    Private Sub PictureBox45_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox45.DoubleClick
        igEzUserLibImage_Click_Now = 45
        InsBlock()
    End Sub

    Private Sub PictureBox46_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox46.DoubleClick
        igEzUserLibImage_Click_Now = 46
        InsBlock()
    End Sub

    Private Sub PictureBox47_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox47.DoubleClick
        igEzUserLibImage_Click_Now = 47
        InsBlock()
    End Sub

    Private Sub PictureBox48_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox48.DoubleClick
        igEzUserLibImage_Click_Now = 48
        InsBlock()
    End Sub

    Private Sub PictureBox49_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox49.DoubleClick
        igEzUserLibImage_Click_Now = 49
        InsBlock()
    End Sub

    Private Sub PictureBox50_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PictureBox50.DoubleClick
        ' A double-click on the last slot ends the form with selection 4, exactly as on every
        ' other slot.
        igEzUserLibImage_Click_Now = 50
        InsBlock()
    End Sub

    ''' <summary>
    ''' Next page: the next iImageFunNum thumbnails of the category.
    ''' </summary>
    Private Sub Button41_Click(sender As System.Object, e As System.EventArgs) Handles Button41.Click
        ' The page is raised before redrawing, so ClearImage and DispImage, which take no
        ' arguments, work from the new igEzUserLibCurPage. Starting at page 1, one click gives
        ' page 2.
        igEzUserLibCurPage = igEzUserLibCurPage + 1
        ' Button42 makes the same three calls in the same order after a page change, so both
        ' directions redraw the same way.
        ClearImage()
        DispImage()
        ' Paging does not reset igEzUserLibImage_Click_Now, so Image_ClickChange runs with the
        ' slot last clicked on the page now shown. Slot 7 on page 1 becomes slot 7 on page 2.
        Image_ClickChange()
    End Sub

    ''' <summary>
    ''' Previous page, down to the first.
    ''' </summary>
    Private Sub Button42_Click(sender As System.Object, e As System.EventArgs) Handles Button42.Click
        ' On page 1 the click does nothing: the page stays 1 and nothing is cleared or redrawn.
        ' Page numbers therefore never go below 1 through this button.
        If igEzUserLibCurPage > 1 Then
            ' From page 3, one click gives page 2.
            igEzUserLibCurPage = igEzUserLibCurPage - 1
            ClearImage()
            DispImage()
            Image_ClickChange()
        End If
    End Sub

    ''' <summary>
    ''' Shows the selected thumbnail large.
    ''' </summary>
    Private Sub Button43_Click(sender As System.Object, e As System.EventArgs) Handles Button43.Click
        ' EzUserLibIncPic is built with no argument, so it gets nothing from this form through its
        ' constructor.
        Dim aFm As New EzUserLibIncPic()
        ' ShowDialog blocks until the preview is closed, so this form takes no input while it is
        ' open.
        aFm.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes. Dispose is called here to
        ' release its window handle and controls.
        aFm.Dispose()
    End Sub

    ''' <summary>
    ''' Selection 1 makes the main loop run EzUserLib_Batch after this form closes.
    ''' </summary>
    Private Sub Button47_Click(sender As System.Object, e As System.EventArgs) Handles Button47.Click
        ' igFormSelNum is set before Close, so the value is in place when the caller's ShowDialog
        ' returns.
        igFormSelNum = 1
        ' On a form shown with ShowDialog, the DialogResult set here becomes the value ShowDialog
        ' returns to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Selection 2 makes the main loop run EzUserLib_MkImage after this form closes. The result
    ''' must be OK, because Cancel ends the loop.
    ''' </summary>
    Private Sub Button46_Click(sender As System.Object, e As System.EventArgs) Handles Button46.Click
        ' Buttons 47, 46, 44 and 45 set selections 1, 2, 3 and 4, and each returns OK.
        ' igFormSelNum alone tells the caller which action was chosen.
        igFormSelNum = 2
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' A blank name leaves the current category name unchanged. Selection 3 then rewrites all 40
    ''' names to the category file.
    ''' </summary>
    Private Sub Button44_Click(sender As System.Object, e As System.EventArgs) Handles Button44.Click
        ' igFormSelNum becomes 3 before the text check, so selection 3 is returned whether or not
        ' the name changed.
        igFormSelNum = 3
        ' Only text of length zero counts as blank. Text made only of spaces passes this test and
        ' is stored as the name.
        If TextBox1.Text <> "" Then
            ' The name is stored under the current category number, so it goes to the category
            ' last chosen with Button1 to Button40.
            sgEzUserLibCatName(igEzUserLibCurCatNum) = TextBox1.Text
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button45_Click(sender As System.Object, e As System.EventArgs) Handles Button45.Click
        ' ComboBox1.Text holds whatever the box shows, so a layer name is taken whether it was
        ' typed or picked from the list.
        sgEzUserLibInsLayer = ComboBox1.Text
        ' A negative entry keeps the previous scale. CInt rounds fractions to the nearest integer,
        ' so 1.6 becomes 2.
        If Val(TextBox2.Text) >= 0 Then
            ' Val reads the leading number and stops at the first character it cannot use. So
            ' "12abc" gives 12, and text with no number gives 0, which passes the test and sets
            ' the scale to 0.
            igEzUserLibInsSca = CInt(Val(TextBox2.Text))
        End If
        ' Selection 4 is the same result the double-click path returns through InsBlock. This
        ' button does not set igEzUserLibImage_Click_Now, so the slot used is the one the last
        ' click or double-click stored.
        igFormSelNum = 4
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' The caller must set igEzUserLibImage_Click_Now first. The insert reads that slot only after
    ''' this form has closed.
    ''' </summary>
    Private Sub InsBlock()
        ' InsBlock repeats Button45's steps exactly, so the layer and scale are read from the form
        ' the same way on either path to selection 4.
        sgEzUserLibInsLayer = ComboBox1.Text
        ' Val recognises only a period as the decimal separator, whatever the culture, so "1,5"
        ' gives 1. It also skips spaces, so "1 5" gives 15.
        If Val(TextBox2.Text) >= 0 Then
            ' CInt rounds halves to the nearest even integer: 2.5 gives 2 and 3.5 gives 4. A value
            ' beyond the Integer range, such as 3000000000, makes CInt throw OverflowException
            ' before igFormSelNum is set, and the form stays open.
            igEzUserLibInsSca = CInt(Val(TextBox2.Text))
        End If
        ' The layer, the scale, the slot and the selection number are all set before Close,
        ' because no code on this form runs after it to supply them.
        igFormSelNum = 4
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
