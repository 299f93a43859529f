' Reads parcel point coordinates from a dialog and draws them into model space of the running
' AutoCAD drawing. The main routine reopens the dialog until it is cancelled. Each accepted text
' goes through sEzLand_ChkBigFons, which keeps only numeric four-field lines. sEzLand_DrawSite
' then labels every point, joins the points of one parcel into a closed outline and puts the
' parcel name at the mean of its points. The routines share the AcadApp and Thisdrawing globals
' and the public text field, and Thisdrawing is set before any drawing.
Imports Autodesk.AutoCAD.Interop.Common

Module EzLandCoordtrans_Sub
    ''' <summary>
    ''' Holds the raw text read after each accepted dialog. It is cleared once before the loop, not
    ''' on each pass, so an accepted dialog that leaves it unchanged draws the same text again.
    ''' </summary>
    Public sEzLand_TextCont As String
    Public Sub EzLandCoordtrans_Main()

        ' GetObject with an empty path attaches to an AutoCAD session that is already running
        ' rather than starting one, and it raises an error if none is running.
        AcadApp = GetObject(, "AutoCAD.Application")
        Thisdrawing = AcadApp.ActiveDocument


        sEzLand_TextCont = ""
        Dim bLoop As Boolean
        bLoop = True
        While bLoop
            ' A fresh form is built on each pass and disposed at the end of it, so no form state
            ' carries between passes.
            Dim aFm As New EzLandCoordtrans
            If aFm.ShowDialog = DialogResult.Cancel Then
                bLoop = False
            Else
                If sEzLand_TextCont <> "" Then
                    Dim strTmp As String
                    ' Only lines that pass the filter reach drawing; if none pass, nothing is
                    ' drawn and the view is not zoomed.
                    strTmp = sEzLand_ChkBigFons(sEzLand_TextCont)
                    If strTmp <> "" Then
                        sEzLand_DrawSite(strTmp)
                        Thisdrawing.Application.ZoomExtents()
                    End If
                End If
            End If
            aFm.Dispose()
        End While

        Thisdrawing = Nothing

    End Sub
    ''' <summary>
    ''' Keeps only lines made of digits, '.', '-' and exactly three separators, with each space or
    ''' comma turned into a comma. For example, '12 3,100.5,-20.3' followed by CR LF becomes
    ''' '12,3,100.5,-20.3' CR LF. Two spaces in a row count as two separators, and any letter drops
    ''' the line. Kept lines keep their own CR.
    ''' </summary>
    Private Function sEzLand_ChkBigFons(ByVal sS1 As String) As String
        Dim tmpstr As String = ""
        Dim rtnstr As String = ""
        Dim chkbig As Boolean = False
        Dim comcount, i, nAcode As Integer
        comcount = 0
        For i = 1 To Len(sS1)
            Select Case Asc(Mid(sS1, i, 1))
                Case 32, 44
                    tmpstr = tmpstr & ","
                    comcount = comcount + 1
                Case 13
                    '本行折線處理
                    tmpstr = tmpstr & Mid(sS1, i, 1)
                ' LF closes the line: it is kept only if it had no rejected character and exactly
                ' three separators, and then all per-line state resets.
                Case 10
                    If chkbig = False And comcount = 3 Then
                        rtnstr = rtnstr & tmpstr & vbLf
                    End If
                    tmpstr = ""
                    comcount = 0
                    chkbig = False
                Case 46
                    tmpstr = tmpstr & "."
                Case 45
                    tmpstr = tmpstr & "-"
                Case Else
                    nAcode = Asc(Mid(sS1, i, 1))
                    If (nAcode > 47) And (nAcode < 58) Then
                        tmpstr = tmpstr & Mid(sS1, i, 1)
                    Else
                        chkbig = True
                    End If
            End Select
        Next
        ' A last line with no trailing LF is judged the same way and gets a CR, because the
        ' drawing routine ends each record on a CR.
        If Len(tmpstr) > 0 Then
            If chkbig = False And comcount = 3 Then
                rtnstr = rtnstr & tmpstr & Chr(13)
            End If
        End If
        sEzLand_ChkBigFons = rtnstr
    End Function
    ''' <summary>
    ''' Walks the filtered text field by field: the first three commas end the parcel name, the
    ''' point name and X, and a CR ends Y. Coordinates are scaled by MU2 and summed per parcel so
    ''' that each label can sit at the mean point.
    ''' </summary>
    Private Sub sEzLand_DrawSite(ByVal sS1 As String)

        Dim i, MU2, nC, nLastNC As Integer
        Dim TextSize As Double
        Dim strTmp, strCurParcel, strTmpX As String
        Dim strParcel, strPoint, strX, strY As String
        Dim nCoordX, nCoordY As Double
        Dim chkgethead As Boolean
        Dim nCoordSumX, nCoordSumY As Double
        Dim nCnt As Integer
        Dim nTmp As Object
        Dim ArrayBegin(2), ArrayP2(2), nFirst(2), nPrev(2), ArrayTmp(2) As Double
        Dim chkLast As Boolean

        ' USERI2 selects the coordinate multiplier: 1 gives 100, 2 gives 1000, 3 gives 1, and
        ' anything else 100, as EZCAL's unit rate takes anything else as 1.
        nTmp = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("useri2")
        If nTmp = 1 Then
            MU2 = 100
        ElseIf nTmp = 2 Then
            MU2 = 1000
        ElseIf nTmp = 3 Then
            MU2 = 1
        Else
            MU2 = 100
        End If
        TextSize = CDbl(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("textsize"))

        nCnt = Len(sS1)
        chkgethead = False
        nLastNC = 0
        strTmp = ""
        chkLast = True
        strCurParcel = ""
        nCoordSumX = 0
        nCoordSumY = 0
        nC = 0
        strParcel = ""
        strPoint = ""
        strX = ""
        strY = ""
        For i = 1 To nCnt

            ' Each CR marks a completed record, and the check below draws it on that same
            ' character.
            If Asc(Mid(sS1, i, 1)) = 13 Then
                chkgethead = True
            End If

            Select Case Asc(Mid(sS1, i, 1))
                Case 44
                    nLastNC = nLastNC + 1
                    Select Case nLastNC
                        Case 1
                            strParcel = strTmp
                            If strCurParcel = "" Then
                                strCurParcel = strTmp
                            End If
                        Case 2
                            strPoint = strTmp
                        Case 3
                            nCoordX = Val(strTmp) * MU2
                            strX = strTmp
                            nCoordSumX = nCoordSumX + nCoordX
                    End Select
                    strTmp = ""
                Case 13
                    nCoordY = Val(strTmp) * MU2
                    strY = strTmp
                    nCoordSumY = nCoordSumY + nCoordY
                    chkgethead = True
                    strTmp = ""
                    ' Resetting nLastNC lets the next record's commas start again at the parcel
                    ' field.
                    nLastNC = 0
                Case 10
                Case Else
                    strTmp = strTmp & Mid(sS1, i, 1)
            End Select

            ' The four strings are never cleared, so after the first full record this test passes
            ' on every CR.
            If chkgethead = True And Len(strParcel) > 0 And Len(strPoint) > 0 And Len(strX) > 0 And Len(strY) > 0 Then

                If strCurParcel <> strParcel Then
                    ' The current point is already in the sums while nC still counts only the
                    ' previous parcel, so that point is subtracted out: previous X values 10, 20
                    ' and 30 with a new X of 50 give (110 - 50) / 3 = 20.
                    ArrayTmp(0) = (nCoordSumX - nCoordX) / nC
                    ArrayTmp(1) = (nCoordSumY - nCoordY) / nC
                    Thisdrawing.ModelSpace.AddText(strCurParcel, ArrayTmp, TextSize)
                    ' The sums restart from the point that opens the new parcel.
                    nCoordSumX = nCoordX
                    nCoordSumY = nCoordY
                    ' Join the previous parcel's last point (nPrev) back to its first point (nFirst)
                    ' to close its boundary.
                    gEz_NewLine(nPrev, nFirst, 0, "", "")
                    chkLast = True
                    strCurParcel = strParcel
                    nC = 0
                End If

                nC = nC + 1
                ArrayBegin(0) = nCoordX
                ArrayBegin(1) = nCoordY
                ArrayBegin(2) = 0
                Thisdrawing.ModelSpace.AddText(strParcel, ArrayBegin, TextSize)
                ' The point name and the raw '(x,y)' text stack below the parcel name, each 1.5
                ' text heights lower; the raw text shows the unscaled input values.
                ArrayBegin(1) = ArrayBegin(1) - TextSize * 1.5
                Thisdrawing.ModelSpace.AddText(strPoint, ArrayBegin, TextSize)
                strTmpX = "(" & strX & "," & strY & ")"
                ArrayBegin(1) = ArrayBegin(1) - TextSize * 1.5
                Thisdrawing.ModelSpace.AddText(strTmpX, ArrayBegin, TextSize)
                chkgethead = False
                ' The first point of a parcel only records where the outline starts; each later
                ' point passes the segment from the previous point to gEz_NewLine.
                If chkLast = True Then
                    nPrev(0) = nCoordX
                    nPrev(1) = nCoordY
                    nPrev(2) = 0
                    nFirst(0) = nCoordX
                    nFirst(1) = nCoordY
                    nFirst(2) = 0
                    ArrayTmp(0) = nCoordX
                    ArrayTmp(1) = nCoordY
                    ArrayTmp(2) = 0
                    chkLast = False
                Else
                    ArrayP2(0) = nCoordX
                    ArrayP2(1) = nCoordY
                    ArrayP2(2) = 0
                    gEz_NewLine(nPrev, ArrayP2, 0, "", "")
                    nPrev(0) = nCoordX
                    nPrev(1) = nCoordY
                    nPrev(2) = 0
                    ArrayTmp(0) = (ArrayTmp(0) + nCoordX) / 2
                    ArrayTmp(1) = (ArrayTmp(1) + nCoordY) / 2
                End If
            End If


        Next

        ' Every kept record ends with a CR, so the loop has already drawn the last point.
        If Len(strParcel) > 0 And Len(strPoint) > 0 And Len(strX) > 0 And Len(strY) > 0 Then
            ' After the loop the last parcel is closed and labelled; its sums restarted at its
            ' first point, so here they cover only its points.
            gEz_NewLine(nPrev, nFirst, 0, "", "")
            ArrayTmp(0) = nCoordSumX / nC
            ArrayTmp(1) = nCoordSumY / nC
            Thisdrawing.ModelSpace.AddText(strCurParcel, ArrayTmp, TextSize)
        End If

    End Sub
End Module
