Imports Autodesk.AutoCAD.Interop.Common

Public Class EzLandCoordtransTests
    Public Sub New()
        Session.Load()
    End Sub

    Private Shared Function Described(doc As AcadDocument) As String()
        Return doc.Entities.Select(Function(e) If(e.ObjectName = "AcDbLine", "-", e.TextString & "@") &
                                       String.Join(" ", e.Points.Select(Function(p) Math.Round(p(0), 2) & "," & Math.Round(p(1), 2)))).ToArray()
    End Function

    <Fact>
    Public Sub PastedParcelsAreLabelledJoinedAndClosed()
        ' USERI2 3 takes the coordinates as they are; TEXTSIZE 2.5 gives labels 2 high, 3 apart.
        Dim doc = Run("EZLANDCOORDTRANS", "set USERI2 3", "",
            Sub(f)
                Control(f, "TextBox1").Text = "1,1,0,0" & vbCrLf & "1,2,10,0" & vbCrLf & "1,3,10,10" & vbCrLf & "1,4x,1,2" & vbCrLf &
                                              "2 5 20 20" & vbCrLf & "1,2,3" & vbCrLf & "2,6,30,20" & vbCrLf & "2,7,-30,20"
                Click(f, "Button1")
            End Sub)
        Assert.Equal({"1@0,0", "1@0,-3", "(0,0)@0,-6",
                      "1@10,0", "2@10,-3", "(10,0)@10,-6", "-0,0 10,0",
                      "1@10,10", "3@10,7", "(10,10)@10,4", "-10,0 10,10",
                      "1@6.67,3.33", "-10,10 0,0",
                      "2@20,20", "5@20,17", "(20,20)@20,14",
                      "2@30,20", "6@30,17", "(30,20)@30,14", "-20,20 30,20",
                      "2@-30,20", "7@-30,17", "(-30,20)@-30,14", "-30,20 -30,20",
                      "2@-30,20", "7@-30,17", "(-30,20)@-30,14", "--30,20 20,20",
                      "2@6.67,20"}, Described(doc))
        Assert.Equal(2, doc.Entities(0).Height)
    End Sub

    <Fact>
    Public Sub Useri2ScalesThePositionsButNotTheLabels()
        Dim doc = Run("EZLANDCOORDTRANS", "set USERI2 2", "",
            Sub(f)
                Control(f, "TextBox1").Text = "1,1,0.5,0.25"
                Click(f, "Button1")
            End Sub)
        Assert.Equal({"1@500,250", "1@500,247", "(0.5,0.25)@500,244"}, Described(doc).Take(3))
    End Sub

    <Fact>
    Public Sub CancelledDialogDrawsNothing()
        Dim doc = Run("EZLANDCOORDTRANS", "set USERI2 1", "", Sub(f) Control(f, "TextBox1").Text = "1,A,0,0")
        Assert.Empty(doc.Entities)
    End Sub
End Class
