Imports Autodesk.AutoCAD.Interop.Common

Public Class EzCalTests
    ''' <summary>
    ''' Entities are picked by their 1-based place in this list: 1, 2 and 6 are texts, 7 is an
    ''' aligned dimension, and the others are rotated dimensions, 5 with the override 400cm and 8
    ''' with &lt;&gt;.
    ''' </summary>
    Private Const Drawing = "text 0,0,0 2.5 0 A=3*4=12.5" & vbLf &
                            "text 0,5,0 2.5 0 7" & vbLf &
                            "dimrotated 250 0" & vbLf &
                            "dimrotated 150 0" & vbLf &
                            "dimrotated 999 0 400cm" & vbLf &
                            "text 0,9,0 2.5 0 4" & vbLf &
                            "dimaligned 300 0 300" & vbLf &
                            "dimrotated 180 0 <>"

    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test starts with its own folder and a
    ''' freshly loaded plug-in.
    ''' </summary>
    Public Sub New()
        Session.Load()
    End Sub

    ''' <summary>
    ''' Sets all six checkboxes in one place, with CheckBox4 and CheckBox5 always cleared, so a test
    ''' states only the options it relies on.
    ''' </summary>
    Private Shared Sub Options(f As Form, PreWithAdd As Boolean, FoLWithLF As Boolean, GetRight As Boolean, Optional FoLWithEqu As Boolean = False)
        Check(f, "CheckBox1", PreWithAdd)
        Check(f, "CheckBox2", FoLWithLF)
        Check(f, "CheckBox3", GetRight)
        Check(f, "CheckBox4", False)
        Check(f, "CheckBox5", False)
        Check(f, "CheckBox6", FoLWithEqu)
    End Sub

    <Fact>
    Public Sub PickedTextsAndDimensionsFillTheFormula()
        Dim formula = "", result = ""
        ' The first step handles the dialog as it opens, and Button1 starts the picks; the second
        ' step handles the dialog that opens after the picks.
        Run("EZCAL", Drawing, "1 2 3 7 8" & vbLf,
            Sub(f)
                Options(f, True, True, True)
                Click(f, "Button1")
            End Sub,
            Sub(f)
                formula = Control(f, "TextBox1").Text
                Click(f, "Button7")
                result = Control(f, "TextBox2").Text
            End Sub)
        ' The aligned dimension (7) is not taken; the right side of "=" keeps its number; the
        ' override <> gives the measurement.
        Assert.Equal("+12.5" & vbCrLf & "+7" & vbCrLf & "+250" & vbCrLf & "+180" & vbCrLf, formula)
        ' 12.5 + 7 + 250 + 180 = 449.5, shown with two decimals.
        Assert.Equal("449.50", result)
    End Sub

    <Fact>
    Public Sub LeftSideOfPickedTextsRunsTogetherWithoutLineBreaks()
        Dim formula = ""
        ' With CheckBox4 on and every other option off, text 1 adds only "A", the part before its
        ' first "=", and text 2 adds "7", with no sign or line break between them.
        Run("EZCAL", Drawing, "1 2" & vbLf,
            Sub(f)
                Options(f, False, False, False)
                Check(f, "CheckBox4", True)
                Click(f, "Button1")
            End Sub,
            Sub(f) formula = Control(f, "TextBox1").Text)
        Assert.Equal("A7", formula)
    End Sub

    <Fact>
    Public Sub WritingPutsFormulaAndResultAtThePickedPoint()
        ' 10,20 is the insertion point. With FoLWithEqu on, the text is the formula, "=" and 3*4+2
        ' = 14 at two decimals, since x multiplies.
        Dim doc = Run("EZCAL", "", "10,20" & vbLf,
            Sub(f)
                Options(f, False, False, False, FoLWithEqu:=True)
                Control(f, "TextBox1").Text = "3x4+2"
                Click(f, "Button2")
            End Sub)
        Dim text = Assert.Single(doc.Entities)
        Assert.Equal("text 10,20,0 2.5 0 3x4+2=14.00", text.ToString())
    End Sub

    <Fact>
    Public Sub WritingWithoutTheResultOptionWritesTheFormulaAlone()
        Dim doc = Run("EZCAL", "", "1,2" & vbLf,
            Sub(f)
                Options(f, False, False, False, FoLWithEqu:=False)
                Control(f, "TextBox1").Text = "3x4"
                Click(f, "Button2")
            End Sub)
        Assert.Equal("3x4", Assert.Single(doc.Entities).TextString)
    End Sub

    <Fact>
    Public Sub CancelledPointWritesNothing()
        ' Empty input ends the point prompt without a point, so Button2 adds no entity.
        Dim doc = Run("EZCAL", "", "",
            Sub(f)
                Control(f, "TextBox1").Text = "3x4"
                Click(f, "Button2")
            End Sub)
        Assert.Empty(doc.Entities)
    End Sub

    <Fact>
    Public Sub UpdateWritesEachLineIntoThePickedEntity()
        ' The three entities are a text, a dimension with no override, and a dimension whose
        ' override 300 stands over a measurement of 100.
        Dim doc = Run("EZCAL", "text 0,0,0 2.5 0 5" & vbLf & "dimrotated 250 0" & vbLf & "dimrotated 100 0 300", "1 2 3" & vbLf,
            Sub(f)
                Options(f, False, True, False)
                Click(f, "Button1")
            End Sub,
            Sub(f)
                ' The third line shows the override as 300.0 rather than the measurement 100. Each
                ' line of TextBox1 belongs, in order, to one picked entity.
                Assert.Equal("5" & vbCrLf & "250" & vbCrLf & "300.0" & vbCrLf, Control(f, "TextBox1").Text)
                Control(f, "TextBox1").Text = "6" & vbCrLf & "260" & vbCrLf & "310"
                Click(f, "Button3")
            End Sub)
        ' A dimension without an override takes the new value as its measurement and keeps an
        ' empty override; one with an override has only that override replaced.
        Assert.Equal("6", doc.Entities(0).TextString)
        Assert.Equal(260, doc.Entities(1).Measurement)
        Assert.Equal("", doc.Entities(1).TextOverride)
        Assert.Equal("310", doc.Entities(2).TextOverride)
        Assert.Equal(100, doc.Entities(2).Measurement)
    End Sub

    <Fact>
    Public Sub AreaPicksAddUpRectangleTriangleAndTrapezoid()
        Dim seen As New List(Of String)
        ' Records the formula and the result each time the dialog opens again after an area pick.
        Dim record = Sub(f As Form) seen.Add(Control(f, "TextBox1").Text & " = " & Control(f, "TextBox2").Text)
        ' Rectangle: bases 3 and 4, height 5 (its override 400cm); triangle: base 3, height 6 (a
        ' text); trapezoid: bases 3 and 4, height 6.
        Run("EZCAL", Drawing, "3 4" & vbLf & "5" & vbLf & "3" & vbLf & "6" & vbLf & "3" & vbLf & "4" & vbLf & "6" & vbLf,
            Sub(f) Click(f, "Button4"),
            Sub(f)
                ' Dimensions 3 and 4 give 250/100 = 2.5 and 150/100 = 1.5. The override 400cm
                ' gives the height 4.0, while text 6 gives 4 as written.
                record(f)
                Click(f, "Button5")
            End Sub,
            Sub(f)
                record(f)
                Click(f, "Button6")
            End Sub,
            Sub(f) record(f))
        ' Running totals: 4*4.0 = 16, then 2.5*4/2 = 5 makes 21, then 4*4/2 = 8 makes 29.
        Assert.Equal({"(2.5+1.5)*4.0 = 16.00",
                      "(2.5+1.5)*4.0+2.5*4/2 = 21.00",
                      "(2.5+1.5)*4.0+2.5*4/2+(2.5+1.5)*4/2 = 29.00"}, seen)
    End Sub

    <Fact>
    Public Sub AreaPickWithNothingPickedAddsNothing()
        Dim formula = Nothing
        ' A lone line feed ends the pick at once, so no term is added and the formula stays empty.
        Run("EZCAL", Drawing, vbLf,
            Sub(f) Click(f, "Button4"),
            Sub(f) formula = Control(f, "TextBox1").Text)
        Assert.Equal("", formula)
    End Sub

    <Fact>
    Public Sub ExpressionRules()
        ' The list covers a leading dot, x as multiplication, left-to-right division, dropped
        ' thousands commas, and a unit and line break passed over before +2. Implicit products, a
        ' sign after an operator, an unclosed bracket, a trailing operator, empty input and
        ' division by zero each give ERROR.
        Dim formulas = {"2+3*4", "(2+3)*4", "-(2+3)", ".5+1", "3x4", "8/2*3", "-6/3", "1,200+1", "3 m" & vbCrLf & "+2", "2(3)", "2*-3", "(2+3", "3*", "", "1/0"}
        Dim results As New List(Of String)
        Run("EZCAL", "", "",
            Sub(f)
                For Each formula In formulas
                    Control(f, "TextBox1").Text = formula
                    ' Button7 evaluates TextBox1 into TextBox2 without closing the dialog, so one
                    ' dialog serves every formula.
                    Click(f, "Button7")
                    results.Add(Control(f, "TextBox2").Text)
                Next
            End Sub)
        Assert.Equal({"14.00", "20.00", "-5.00", "1.50", "12.00", "12.00", "-2.00", "1201.00", "5.00", "ERROR", "ERROR", "ERROR", "ERROR", "ERROR", "ERROR"}, results)
    End Sub
End Class
