Imports Autodesk.AutoCAD.Interop.Common

Public Class EzLandCoordtransTests
    Public Sub New()
        Session.Load()
    End Sub

    ''' <summary>
    ''' Flattens entities for comparison: a line becomes "-" and its points, and a text becomes its
    ''' string, "@" and its position, with coordinates rounded to two places.
    ''' </summary>
    Private Shared Function Described(doc As AcadDocument) As String()
        Return doc.Entities.Select(Function(e) If(e.ObjectName = "AcDbLine", "-", e.TextString & "@") &
                                       String.Join(" ", e.Points.Select(Function(p) Math.Round(p(0), 2) & "," & Math.Round(p(1), 2)))).ToArray()
    End Function

    <Fact>
    Public Sub PastedParcelsAreLabelledJoinedAndClosed()
        ' USERI2 3 takes the coordinates as they are; TEXTSIZE 2.5 gives labels 2.5 high, 3.75 apart.
        ' The last point is labelled once.
        Dim doc = Run("EZLANDCOORDTRANS", "set USERI2 3", "",
            Sub(f)
                ' Rows hold parcel, point, x and y, split by commas or spaces. 1,4x,1,2 and the
                ' three-field 1,2,3 are skipped.
                Control(f, "TextBox1").Text = "1,1,0,0" & vbCrLf & "1,2,10,0" & vbCrLf & "1,3,10,10" & vbCrLf & "1,4x,1,2" & vbCrLf &
                                              "2 5 20 20" & vbCrLf & "1,2,3" & vbCrLf & "2,6,30,20" & vbCrLf & "2,7,-30,20"
                Click(f, "Button1")
            End Sub)
        ' Each point gets three labels stacked 3.75 apart: parcel, point and the typed
        ' coordinates. Consecutive points are joined, and an ended parcel is closed to its first
        ' point and labelled at the mean of its points, (0+10+10)/3 = 6.67 and (0+0+10)/3 = 3.33.
        Assert.Equal({"1@0,0", "1@0,-3.75", "(0,0)@0,-7.5",
                      "1@10,0", "2@10,-3.75", "(10,0)@10,-7.5", "-0,0 10,0",
                      "1@10,10", "3@10,6.25", "(10,10)@10,2.5", "-10,0 10,10",
                      "1@6.67,3.33", "-10,10 0,0",
                      "2@20,20", "5@20,16.25", "(20,20)@20,12.5",
                      "2@30,20", "6@30,16.25", "(30,20)@30,12.5", "-20,20 30,20",
                      "2@-30,20", "7@-30,16.25", "(-30,20)@-30,12.5", "-30,20 -30,20",
                      "--30,20 20,20",
                      "2@6.67,20"}, Described(doc))
        Assert.Equal(2.5, doc.Entities(0).Height)
    End Sub

    <Fact>
    Public Sub Useri2ScalesThePositionsButNotTheLabels()
        Dim doc = Run("EZLANDCOORDTRANS", "set USERI2 2", "",
            Sub(f)
                Control(f, "TextBox1").Text = "1,1,0.5,0.25"
                Click(f, "Button1")
            End Sub)
        ' USERI2 2 multiplies positions by 1000, so 0.5 becomes 500, yet the labels stay 3.75
        ' apart and show the typed coordinates.
        Assert.Equal({"1@500,250", "1@500,246.25", "(0.5,0.25)@500,242.5"}, Described(doc).Take(3))
        ' USERI2 0, its default, scales as 1 does.
        doc = Run("EZLANDCOORDTRANS", "set USERI2 0", "",
            Sub(f)
                Control(f, "TextBox1").Text = "1,1,0.5,0.25"
                Click(f, "Button1")
            End Sub)
        ' USERI2 0 multiplies by 100, so 0.5,0.25 lands at 50,25.
        Assert.Equal("1@50,25", Described(doc)(0))
    End Sub

    <Fact>
    Public Sub CancelledDialogDrawsNothing()
        ' No button is pressed, so the dialog is closed unconfirmed and nothing is drawn, even for
        ' the typed row.
        Dim doc = Run("EZLANDCOORDTRANS", "set USERI2 1", "", Sub(f) Control(f, "TextBox1").Text = "1,A,0,0")
        Assert.Empty(doc.Entities)
    End Sub
End Class
