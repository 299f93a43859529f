Imports System.Drawing
Imports System.Reflection
Imports System.Text

Public Class EzUserLibTests
    ''' <summary>
    ''' Two layers with DOOR current, plus a line and a text that the block test picks as entities 1
    ''' and 2.
    ''' </summary>
    Private Const Drawing = "layer WALL" & vbLf & "layer DOOR" & vbLf & "set CLAYER DOOR" & vbLf &
                            "line 10,10,0 20,10,0 0 ByLayer 256" & vbLf & "text 15,12,0 2.5 0 A"

    ''' <summary>Twelve categories, two named; a default layer for the second; pictures 1 and 3 in
    ''' the first, 2 and 51 in the second.</summary>
    Public Sub New()
        ' ezuserlib_02lay gives category 2 the default layer WALL, and ezuserlib_inssca 2 becomes
        ' the scale shown in TextBox2.
        Session.Load("userlibpath=%DIR%/lib" & vbLf & "ezdatabase_path=%DIR%/db" & vbLf & "userlibtotcatnum=12" & vbLf &
                     "ezuserlib_layctr=1" & vbLf & "ezuserlib_inssca=2" & vbLf & "ezuserlib_02lay=WALL")
        ' The catalogue is written in Big5. Its # line is no category, so 門窗 and 傢俱 name
        ' categories 1 and 2.
        File.WriteAllText(Dir & "/db\ezuserlibcat.txt", "# 分類" & vbCrLf & "門窗" & vbCrLf & "傢俱" & vbCrLf, Encoding.GetEncoding("BIG5"))
        ' Each block needs a picture and a drawing named ezuNN-M inside usrlibNN; the pictures are
        ' PNG data under a .wmf name.
        For Each name In {"usrlib01\ezu01-1", "usrlib01\ezu01-3", "usrlib02\ezu02-2", "usrlib02\ezu02-51"}
            Using picture As New Bitmap(8, 8)
                picture.Save(Dir & "/lib\" & name & ".wmf", Imaging.ImageFormat.Png)
            End Using
            File.WriteAllText(Dir & "/lib\" & name & ".dwg", "line 0,0,0 1,0,0 0 ByLayer 256")
        Next
    End Sub

    ''' <summary>
    ''' Calls a control's protected raising method, such as OnClick or OnDoubleClick, through
    ''' reflection, since picture boxes offer no PerformClick.
    ''' </summary>
    Private Shared Sub Raise(f As Form, Name As String, Handler As String)
        GetType(Control).GetMethod(Handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Control(f, Name), {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Packs the title, the name box, the layer list and whether each of the first four picture
    ''' boxes holds an image (P) or not (-) into one string.
    ''' </summary>
    Private Shared Function Shown(f As Form) As String
        Dim s = f.Text & "|" & Control(f, "TextBox1").Text & "|" & Control(f, "ComboBox1").Text & "|"
        For i = 1 To 4
            s &= If(CType(Control(f, "PictureBox" & i), PictureBox).Image Is Nothing, "-", "P")
        Next
        Return s
    End Function

    <Fact>
    Public Sub BrowsingShowsCategoriesPagesAndTheSelection()
        Dim seen As New List(Of String)
        Run("EZUSERLIB", Drawing, "",
            Sub(f)
                seen.Add(Shown(f))
                Click(f, "Button2")
                seen.Add(Shown(f))
                ' Page 2 starts with block 51 in the first picture box.
                Click(f, "Button41")
                seen.Add(Shown(f))
                ' Choosing the third box on page 2 selects block 53 and gives it a black
                ' background, while the others stay white.
                Raise(f, "PictureBox3", "OnClick")
                seen.Add(Shown(f))
                Assert.Equal(Color.Black, Control(f, "PictureBox3").BackColor)
                Assert.Equal(Color.White, Control(f, "PictureBox1").BackColor)
                Assert.NotEqual(Control(f, "Button1").BackColor, Control(f, "Button2").BackColor)
                ' Two presses from page 2 end on page 1, where the third box now stands for block
                ' 3.
                Click(f, "Button42")
                Click(f, "Button42")
                seen.Add(Shown(f))
                ' Twelve categories take two rows of buttons.
                Assert.True(Control(f, "Button12").Visible)
                Assert.False(Control(f, "Button21").Visible)
                Assert.Equal(499, f.Height)
                ' The layer list holds the drawing's layers: DOOR, the current one, for category
                ' 1, and WALL, category 2's default, after the switch. The list stays disabled.
                Assert.Equal({"0", "DOOR", "WALL"}, CType(Control(f, "ComboBox1"), ComboBox).Items.Cast(Of String)())
                Assert.False(Control(f, "ComboBox1").Enabled)
                Assert.Equal("2", Control(f, "TextBox2").Text)
                Assert.Equal("門窗", Control(f, "Button1").Text)
            End Sub)
        Assert.Equal({"Ez 使用者資料庫 : 門窗        Page : 1        Block : 1|門窗|DOOR|P-P-",
                      "Ez 使用者資料庫 : 傢俱        Page : 1        Block : 1|傢俱|WALL|-P--",
                      "Ez 使用者資料庫 : 傢俱        Page : 2        Block : 51|傢俱|WALL|P---",
                      "Ez 使用者資料庫 : 傢俱        Page : 2        Block : 53|傢俱|WALL|P---",
                      "Ez 使用者資料庫 : 傢俱        Page : 1        Block : 3|傢俱|WALL|-P--"}, seen)
    End Sub

    <Fact>
    Public Sub DoubleClickInsertsTheBlockAtEachPickedPoint()
        Dim shown = 0
        Dim doc = Run("EZUSERLIB", "", "10,10" & vbLf & "20,5" & vbLf,
            Sub(f)
                Control(f, "TextBox2").Text = "3"
                ' The third box of category 1, page 1, is block ezu01-3, and the 3 typed in
                ' TextBox2 becomes its insertion scale.
                Raise(f, "PictureBox3", "OnDoubleClick")
            End Sub,
            Sub(f) shown += 1)
        ' Both picked points take the same block, and the empty input after them ends the inserts;
        ' the dialog then opens again exactly once.
        Assert.Equal(1, shown)
        Assert.Equal(2, doc.Entities.Count)
        Assert.EndsWith("ezu01-3 10,10,0 3 0 0", doc.Entities(0).ToString())
        Assert.EndsWith("ezu01-3 20,5,0 3 0 0", doc.Entities(1).ToString())
    End Sub

    <Fact>
    Public Sub MakingABlockSavesPictureAndEntitiesAroundTheBasePoint()
        ' Box 5 names the new block ezu01-5. Picks 1 2 take the line and the text, and 10,10 is
        ' the base point, so the saved copy is shifted by -10,-10: the text at 15,12 lands at 5,2.
        Dim doc = Run("EZUSERLIB", Drawing, "1 2" & vbLf & "10,10" & vbLf,
            Sub(f)
                Raise(f, "PictureBox5", "OnClick")
                Click(f, "Button46")
            End Sub)
        Assert.Equal({"line 0,0,0 10,0,0 0 ByLayer 256", "text 5,2,0 2.5 0 A"}, File.ReadAllLines(Dir & "/lib\usrlib01\ezu01-5.dwg"))
        Assert.NotNull(Image.FromFile(Dir & "/lib\usrlib01\ezu01-5.wmf"))
        ' The drawing's own entities stay where they were after the block is saved.
        Assert.Equal("line 10,10,0 20,10,0 0 ByLayer 256", doc.Entities(0).ToString())
        ' A block that cannot be written is reported, and the drawing is still restored.
        Directory.CreateDirectory(Dir & "/lib\usrlib01\ezu01-6.dwg")
        Dim message = ""
        doc = Run("EZUSERLIB", Drawing, "1 2" & vbLf & "10,10" & vbLf,
            Sub(f)
                Raise(f, "PictureBox6", "OnClick")
                Click(f, "Button46")
            End Sub,
            Sub(f) message = f.GetType().Name)
        Assert.Equal("MessageBoxForm", message)
        Assert.Equal("line 10,10,0 20,10,0 0 ByLayer 256", doc.Entities(0).ToString())
    End Sub

    <Fact>
    Public Sub BatchMakesAnEntryOfEveryNumberedDrawing()
        ' A drawing named by a bare number in a category folder is copied by Button47 to
        ' ezu01-7.dwg and given a picture, and the open drawing gains nothing.
        File.WriteAllText(Dir & "/lib\usrlib01\7.dwg", "text 0,0,0 2.5 0 seven")
        Dim doc = Run("EZUSERLIB", "", "", Sub(f) Click(f, "Button47"))
        Assert.Equal("text 0,0,0 2.5 0 seven", File.ReadAllText(Dir & "/lib\usrlib01\ezu01-7.dwg"))
        Assert.NotNull(Image.FromFile(Dir & "/lib\usrlib01\ezu01-7.wmf"))
        Assert.Empty(doc.Entities)
    End Sub

    <Fact>
    Public Sub RenamingACategoryRewritesTheCatalogue()
        Dim names As New List(Of String)
        ' Category 4 is named behind the empty category 3, which must keep its place.
        Run("EZUSERLIB", "", "",
            Sub(f)
                ' Category 4 lies past the two named ones, and Button44 gives it the name in
                ' TextBox1.
                Click(f, "Button4")
                Control(f, "TextBox1").Text = "衛浴"
                Click(f, "Button44")
            End Sub,
            Sub(f)
                names.Add(Control(f, "Button3").Text)
                names.Add(Control(f, "Button4").Text)
                ' An empty name leaves category 4 as it was, which the last step checks.
                Control(f, "TextBox1").Text = ""
                Click(f, "Button44")
            End Sub,
            Sub(f) names.Add(Control(f, "Button4").Text))
        Assert.Equal({"", "衛浴", "衛浴"}, names)
        Dim lines = File.ReadAllLines(Dir & "/db\ezuserlibcat.txt", Encoding.GetEncoding("BIG5"))
        ' The rewritten catalogue has 40 lines, not the 12 configured, and the leading # line is
        ' gone.
        Assert.Equal(40, lines.Length)
        Assert.Equal({"門窗", "傢俱", "", "衛浴", ""}, lines.Take(5))
    End Sub

    <Fact>
    Public Sub EnlargeShowsTheSelectedPicture()
        Dim picture As Image = Nothing
        Run("EZUSERLIB", "", "",
            Sub(f)
                ' Box 3 holds block 3's picture, which Button43 opens in a dialog of its own; the
                ' step captures that dialog's image.
                Raise(f, "PictureBox3", "OnClick")
                Click(f, "Button43")
            End Sub,
            Sub(f) picture = CType(Control(f, "PictureBox1"), PictureBox).Image)
        Assert.NotNull(picture)
    End Sub
End Class
