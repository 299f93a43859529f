' Runs a calculator dialog for AutoCAD drawings. EzCal_Main shows the EzCal form in a loop and
' acts on the code left in iEzCal_RtNum: it collects numbers from picked text and dimensions,
' builds area formulas from dimension picks, writes the formula and its result as new text, or
' writes edited lines back into the last picked entities. The public fields hold the text and
' option flags these routines read and fill. sSLast holds the ss1 selection set, which
' EzCal_SelText fills and EzCal_UpDateText later writes back to. Formulas are evaluated by
' EzCal_StrVal, which keeps only arithmetic characters, then by EzCal_StrToVal, which runs four
' checks, reduces each innermost bracket to a Vn token whose value sits in dEzCal_Tmp_Value, and
' hands the flat remainder to EzCal_cal1.
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Colors

Module EzCal_Sub

    ''' <summary>
    ''' Holds the value of each bracket group that EzCal_StrToVal has reduced, indexed by the number
    ''' in its Vn token. Slot 0 is never written there, and one expression can reduce at most 100
    ''' groups. This is shared module state, so each call of EzCal_StrToVal fills the slots again
    ''' from 1.
    ''' </summary>
    Dim dEzCal_Tmp_Value(100) As Double
    ''' <summary>
    ''' The ss1 selection set from the latest pick. EzCal_SelText leaves it filled for
    ''' EzCal_UpDateText. The dimension pickers and EzCal_Main set it to Nothing, and
    ''' EzCal_UpDateText does nothing while it is Nothing.
    ''' </summary>
    Dim sSLast As AcadSelectionSet

    ''' <summary>
    ''' Action code that EzCal_Main reads after each dialog closes: 1 picks text, 2 writes text, 3
    ''' updates, and 4 to 6 run the rectangle, triangle and trapezoid pickers. Any other value just
    ''' shows the dialog again.
    ''' </summary>
    Public iEzCal_RtNum As Integer
    ''' <summary>
    ''' Formula text. EzCal_UpDateText splits it at carriage returns into one line per picked
    ''' entity, and EzCal_WriteText writes it in front of the '=' and sEzCal_CalText.
    ''' </summary>
    Public sEzCal_TextCont As String
    Public sEzCal_CalText As String
    ''' <summary>
    ''' Receives what EzCal_SelText gathers from picks, or one area formula from cases 4 to 6 of
    ''' EzCal_Main.
    ''' </summary>
    Public sEzCal_SelectTextCont As String
    Public bEzCal_PreWithAdd As Boolean
    Public bEzCal_FoLWithEqu As Boolean
    Public bEzCal_FoLWithLF As Boolean
    Public bEzCal_AddM2 As Boolean
    Public bEzCal_AddP As Boolean
    ''' <summary>
    ''' EzCal_SelText applies bEzCal_GetRight, bEzCal_GetLeft, bEzCal_CalNumOnly and then
    ''' bEzCal_PreWithAdd to each picked string, in that order, and bEzCal_FoLWithLF decides whether
    ''' a line break follows the string.
    ''' </summary>
    Public bEzCal_GetRight As Boolean
    Public bEzCal_GetLeft As Boolean
    Public bEzCal_CalNumOnly As Boolean
    Public bEzCal_ReCal As Boolean

    Public Sub EzCal_Main()
        Dim bLoop As Boolean
        Dim aFm As EzCal
        Dim sSelReturn As String

        ' GetObject with no path binds to the AutoCAD instance that is already running rather than
        ' starting a new one.
        AcadApp = GetObject(, "AutoCAD.Application")
        Thisdrawing = AcadApp.ActiveDocument

        ' Both texts start empty on each run, so a session begins with no formula and no picked
        ' text.
        sEzCal_SelectTextCont = ""
        sEzCal_TextCont = ""

        bLoop = True
        sSLast = Nothing

        ' Each pass builds a fresh form and disposes of it at the bottom. The loop ends only on
        ' Cancel or after a text has been written in case 2.
        While (bLoop)
            ' Reset before each dialog so a code left from an earlier pass is not acted on again
            ' when the dialog closes without setting one.
            iEzCal_RtNum = 0
            aFm = New EzCal

            If aFm.ShowDialog = DialogResult.Cancel Then
                bLoop = False

            Else

                Select Case iEzCal_RtNum
                    Case 1      '選取文字 
                        ' Every action except update clears sSLast first. EzCal_UpDateText can
                        ' therefore act only on a set from a text pick with no other action after
                        ' it.
                        sSLast = Nothing
                        EzCal_SelText()

                    Case 2      '寫入文字 
                        ' Writing ends the session once the text has been placed.
                        sSLast = Nothing
                        EzCal_WriteText()
                        bLoop = False

                    Case 3      '更新文字 
                        ' No reset here: the update writes into the set that an earlier case 1
                        ' left in sSLast.
                        EzCal_UpDateText()

                    Case 4      '更新尺寸 
                        '長短邊尺寸 
                        sSLast = Nothing
                        bEzCal_ReCal = True
                        sSelReturn = EzCal_SelRectDim()
                        ' An empty result leaves sEzCal_SelectTextCont unchanged; an empty result
                        ' comes from a stage with no counted picks. Otherwise the formula is
                        ' joined to existing text with '+', so a rectangle 3*4 picked while
                        ' sEzCal_TextCont holds text arrives as +3*4.
                        If sSelReturn <> "" Then
                            If sEzCal_TextCont = "" Then
                                sEzCal_SelectTextCont = sSelReturn
                            Else
                                sEzCal_SelectTextCont = "+" & sSelReturn
                            End If
                        End If

                    Case 5      '更新三角形尺寸 
                        '三角形尺寸 
                        sSLast = Nothing
                        bEzCal_ReCal = True
                        sSelReturn = EzCal_SelTriangleDim()
                        ' Same joining rule as case 4, applied to the triangle formula.
                        If sSelReturn <> "" Then
                            If sEzCal_TextCont = "" Then
                                sEzCal_SelectTextCont = sSelReturn
                            Else
                                sEzCal_SelectTextCont = "+" & sSelReturn
                            End If
                        End If

                    Case 6      '更新梯型尺寸 
                        '梯型尺寸 
                        sSLast = Nothing
                        bEzCal_ReCal = True
                        sSelReturn = EzCal_SelTrapezoidDim()
                        ' Same joining rule as case 4, applied to the trapezoid formula.
                        If sSelReturn <> "" Then
                            If sEzCal_TextCont = "" Then
                                sEzCal_SelectTextCont = sSelReturn
                            Else
                                sEzCal_SelectTextCont = "+" & sSelReturn
                            End If
                        End If

                End Select
            End If

            ' Disposed on every pass because a new form is created at the top of the next one.
            aFm.Dispose()

        End While

        Thisdrawing = Nothing
    End Sub


    ''' <summary>
    ''' Evaluates a formula string as a Double, or returns the sentinel -987654321.123456 when a
    ''' check fails. Brackets are reduced innermost first: EzCal_cal1 evaluates each group, the
    ''' value is stored in dEzCal_Tmp_Value, and the group is replaced by a token V1, V2 and so on
    ''' until the string is flat. For (1+(2*3))*2, (2*3) becomes V1=6, then (1+V1) becomes V2=7, and
    ''' V2*2 gives 14.
    ''' </summary>
    Public Function EzCal_StrToVal(ByVal S1 As String) As Double
        Dim S2 As String
        Dim bChkFail As Boolean
        Dim iPos, iLen, j1, j2, i1 As Integer

        S2 = ""
        iLen = Len(S1)
        ' Either case of x counts as multiplication, so 3x4 is read as 3*4 before any check sees
        ' it.
        For i1 = 1 To iLen
            If Mid(S1, i1, 1) = "x" Or Mid(S1, i1, 1) = "X" Then S2 = S2 + "*" Else S2 = S2 + Mid(S1, i1, 1)
        Next i1
        S1 = S2

        ' Chk1 to Chk4 each return True on a problem, and each runs only while all earlier ones
        ' passed.
        bChkFail = EzCal_Chk1(S1)
        If bChkFail = False Then
            bChkFail = EzCal_Chk2(S1)
        End If
        If bChkFail = False Then
            bChkFail = EzCal_Chk3(S1)
        End If
        If bChkFail = False Then
            bChkFail = EzCal_Chk4(S1)
        End If

        If bChkFail = False Then
            Dim Lp As Boolean
            Dim strTmp1 As String

            Lp = False
            iLen = Len(S1)
            ' Lp records whether any '(' remains. Chk3 has already proved that the brackets
            ' balance, so each '(' has a later ')' for the loop below to find.
            For i1 = 1 To iLen
                If Mid(S1, i1, 1) = "(" Then
                    Lp = True
                End If
            Next i1

            iPos = 0
            While (Lp)
                iLen = Len(S1)
                j1 = 0
                j2 = 0

                strTmp1 = ""
                ' j1 ends on the last '(' before the first ')', which is the innermost group.
                ' Setting i1 to iLen stops the scan at that ')'.
                For i1 = 1 To iLen
                    If Mid(S1, i1, 1) = "(" Then
                        j1 = i1
                    End If
                    If Mid(S1, i1, 1) = ")" Then
                        j2 = i1
                        i1 = iLen
                    End If
                Next i1

                ' Takes the text strictly between the two brackets. Chk4 has rejected '()', so
                ' this text is never empty.
                strTmp1 = Mid(S1, j1 + 1, j2 - j1 - 1)
                iPos = iPos + 1
                dEzCal_Tmp_Value(iPos) = EzCal_cal1(strTmp1)
                ' The group and its brackets become V plus the counter, so 2*(3+4) turns into 2*V1
                ' with slot 1 holding 7. A user can never type a Vn token, because Chk1 rejects
                ' the letter V.
                S1 = Mid(S1, 1, j1 - 1) & "V" & CStr(iPos) & Mid(S1, j2 + 1, iLen - j2)

                iLen = Len(S1)          'Update the S1 Length
                Lp = False
                For i1 = 1 To iLen
                    If Mid(S1, i1, 1) = "(" Then
                        Lp = True
                    End If
                Next i1
            End While
            ' Val parses the string that EzCal_cal1 returns back into a number.
            EzCal_StrToVal = Val(EzCal_cal1(S1))
        Else
            ' Sentinel that EzCal_StrVal turns into ERROR.
            EzCal_StrToVal = -987654321.123456#
        End If
    End Function

    ''' <summary>
    ''' Returns True when the formula fails any of the four tests below. Every test still runs after
    ''' an earlier one fails, and no later step sets the result back to False. S1 is passed ByVal,
    ''' so the trimming here does not reach the caller.
    ''' </summary>
    Private Function EzCal_Chk1(ByVal S1 As String) As Boolean
        Dim iLenS1 As Integer
        Dim Lp As Boolean
        Dim i, j As Integer
        Dim strTmp1, strTmp2, strTmp3, strTmp4 As String

        EzCal_Chk1 = False
        S1 = Trim(S1)

        '1.Is there another char but  (0 1 2 3 4 5 6 7 8 9 + - * / . ( ) ?
        If S1 = "" Then
            ' An empty or blank formula fails outright.
            EzCal_Chk1 = True
            S1 = "***************"               'Error
        End If

        iLenS1 = Len(S1)
        For i = 1 To iLenS1
            strTmp1 = Mid(S1, i, 1)
            Select Case strTmp1
                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "+", "-", "*", "/", ".", "(", ")"
                    'Okay
                Case Else
                    EzCal_Chk1 = True
            End Select
        Next i

        '2.Are there two operators (+,-,*,/,.) in a row?
        j = 0
        ' j counts a run of operator characters, and the second one in a row fails. So 3*-2 and
        ' 1.+2 are rejected, while (-2) passes because '(' resets the run.
        For i = 1 To iLenS1
            strTmp2 = Mid(S1, i, 1)
            Select Case strTmp2
                Case ".", "+", "-", "*", "/"
                    If j = 1 Then EzCal_Chk1 = True
                    j = j + 1
                Case Else
                    j = 0
            End Select
        Next i

        '3.Start with * / ) is error
        strTmp3 = Mid(S1, 1, 1)
        Select Case strTmp3
            Case "*", "/", ")"
                EzCal_Chk1 = True
        End Select

        '4.Are there two decimal points(.) in one number?
        j = 0
        ' From each '.', the scan runs ahead to the next operator or bracket, and meeting another
        ' '.' first is a failure. So 1.2.3 is rejected while 1.2+3.4 passes. On an operator, i
        ' jumps to it and j is pushed to the end to stop the inner loop.
        For i = 1 To iLenS1
            If Mid(S1, i, 1) = "." Then
                If i < iLenS1 Then
                    Lp = False
                    For j = i + 1 To iLenS1
                        strTmp4 = Mid(S1, j, 1)
                        Select Case strTmp4
                            Case "+", "-", "*", "/", ")", "("
                                i = j
                                j = iLenS1
                            Case "."
                                Lp = True
                        End Select
                    Next j
                    If Lp Then EzCal_Chk1 = True
                End If
            End If
        Next i
    End Function


    ''' <summary>
    ''' Fails when the formula ends with '(', '*' or '/', and repeats Chk1's test for a leading *, /
    ''' or ')'. For a one-character formula, both tests read the same character.
    ''' </summary>
    Private Function EzCal_Chk2(ByVal S1 As String) As Boolean
        Dim strTmp1, strTmp2 As String
        Dim iLenS1 As Integer

        EzCal_Chk2 = False

        'The value of the beginning is wrong? ( ) * / )
        strTmp1 = Mid(S1, 1, 1)
        Select Case strTmp1
            Case ")", "*", "/"
                EzCal_Chk2 = True
        End Select

        'The value of the end is wrong? ( ( * / )
        iLenS1 = Len(S1)
        strTmp2 = Mid(S1, iLenS1, 1)
        Select Case strTmp2
            Case "(", "*", "/"
                EzCal_Chk2 = True
        End Select

    End Function

    ''' <summary>
    ''' Checks bracket balance with a running depth. A ')' that takes the depth below zero fails at
    ''' once and ends the scan, and any depth left at the end also fails. So (1+2)) fails on its
    ''' last character and ((1+2) fails at the end.
    ''' </summary>
    Private Function EzCal_Chk3(ByVal S1 As String) As Boolean
        Dim i, j As Integer

        EzCal_Chk3 = False
        j = 0
        For i = 1 To Len(S1)
            If Mid(S1, i, 1) = "(" Then j = j + 1
            If Mid(S1, i, 1) = ")" Then
                j = j - 1
                If j = -1 Then
                    EzCal_Chk3 = True
                    i = Len(S1)
                End If
            End If
        Next i

        If j <> 0 Then EzCal_Chk3 = True
    End Function

    ''' <summary>
    ''' Checks each bracket against the characters on either side of it. Op1 starts as '+', so a '('
    ''' in first place has no digit before it. Op3 is a space past the end, so a ')' in last place
    ''' has no digit after it.
    ''' </summary>
    Private Function EzCal_Chk4(ByVal S1 As String) As Boolean
        Dim i, j, k As Integer
        Dim Op1, Op2, Op3 As String

        EzCal_Chk4 = False
        j = 0
        k = Len(S1)
        Op1 = "+"
        For i = 1 To k
            Op2 = Mid(S1, i, 1)
            If i = k Then Op3 = " " Else Op3 = Mid(S1, i + 1, 1)    'Next of OP2

            Select Case Op2
                Case "("
                    ' A '(' may not follow a digit, so 2(3+4) fails and must be written 2*(3+4).
                    ' It may not be followed by *, / or ')', which rules out (*2) and ().
                    If (Asc(Op1) > 47 And Asc(Op1) < 58) Then EzCal_Chk4 = True
                    If (Op3 = "*" Or Op3 = "/" Or Op3 = ")") Then EzCal_Chk4 = True
                Case ")"
                    ' A ')' may not follow an operator, as in (2+), nor be followed by a digit, as
                    ' in (2)3.
                    If (Op1 = "+" Or Op1 = "-" Or Op1 = "*" Or Op1 = "/") Then EzCal_Chk4 = True
                    If (Asc(Op3) > 47 And Asc(Op3) < 58) Then EzCal_Chk4 = True
            End Select

            Op1 = Op2
        Next i
    End Function

    ''' <summary>
    ''' Evaluates a flat formula with no brackets, whose numbers may be Vn tokens, and returns the
    ''' result as a string; an empty input gives 0. Operators go to strArr2 and numbers to strArr1
    ''' in the order they appear, so strArr2(k) is the sign or operator in front of number k.
    ''' Products and quotients are folded left to right into the later operand, and then every
    ''' number is summed with its sign.
    ''' </summary>
    Private Function EzCal_cal1(ByVal S1 As String) As String
        Dim iLen, i1, i2 As Integer
        ' Up to 1000 numbers and as many operators fit in one flat formula.
        Dim strArr1(1000), Op1, strTmp1 As String
        Dim strArr2(1000) As String
        Dim Num1(1000) As Double
        Dim Final_V As Double
        Dim strTmp2, strTmp3 As String
        Dim i9 As Integer

        EzCal_cal1 = ""
        Final_V = 0.0#

        iLen = Len(S1)
        If iLen > 0 Then
            strTmp1 = Mid(S1, 1, 1)

            Select Case strTmp1
                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", ".", "V"
                    ' A leading number, .5 too, gets a '+' so every number has an operator in front
                    ' and the two arrays stay aligned. A leading '-' already is one.
                    S1 = "+" & S1
                Case Else

            End Select

            iLen = Len(S1)
            i2 = 0
            i9 = 0
            strTmp2 = ""
            For i1 = 1 To iLen
                strTmp1 = Mid(S1, i1, 1)
                Select Case strTmp1
                    ' Chk1 has already rejected two operators in a row, so each operator here
                    ' pairs with the number that follows it.
                    Case "+", "-", "*", "/"
                        i9 = i9 + 1
                        strArr2(i9) = strTmp1
                        If strTmp2 <> "" Then
                            i2 = i2 + 1
                            strArr1(i2) = strTmp2
                            strTmp2 = ""
                        End If

                    Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", ".", "V"
                        strTmp2 = strTmp2 & strTmp1

                    Case Else
                        'Do Nothing
                End Select
            Next i1
            ' The final number has no operator after it to close it, so it is stored here.
            If strTmp2 <> "" Then
                i2 = i2 + 1
                strArr1(i2) = strTmp2
            End If

            ' A single number or Vn is taken with its own sign, so for -6 strArr2(1) is '-' and
            ' the result is -6, and -(2+3) gives -5.
            If i2 = 1 Then
                If Mid(strArr1(1), 1, 1) = "V" Then          '=V Variable
                    ' A Vn token is looked up by the number after the V, so V12 reads slot 12.
                    Final_V = CDec(dEzCal_Tmp_Value(Val(Mid(strArr1(1), 2, Len(strArr1(1)) - 1))))
                    If strArr2(1) = "-" Then Final_V = Final_V * -1
                Else                                        'Single Num
                    Op1 = strArr2(1)
                    Select Case Op1
                        Case "+"
                            Final_V = CDec(Val(strArr1(1)))
                        Case "-"
                            Final_V = CDec(Val(strArr1(1))) * -1
                    End Select
                End If
            Else
                'Caculate Each Num Value
                For i1 = 1 To i2
                    If Mid(strArr1(i1), 1, 1) = "V" Then
                        Num1(i1) = dEzCal_Tmp_Value(Val(Mid(strArr1(i1), 2, Len(strArr1(i1)) - 1)))
                    Else
                        Num1(i1) = Val(strArr1(i1))
                    End If
                Next i1

                'Caculate  * / 
                For i1 = 1 To i2
                    ' For * or / at position i1, the product or quotient of numbers i1-1 and i1
                    ' replaces number i1 and takes over the sign in front of number i1-1. Number
                    ' i1-1 then becomes +0. A chain such as 2*3*4 carries 6 into the second slot
                    ' and then 24 into the third, so the left-to-right order is kept.
                    Select Case strArr2(i1)
                        Case "*"
                            Num1(i1) = CDec(Num1(i1 - 1)) * CDec(Num1(i1))
                            strArr2(i1) = strArr2(i1 - 1)
                            Num1(i1 - 1) = 0.0#
                            strArr2(i1 - 1) = "+"
                        Case "/"
                            ' Decimal division throws on a zero divisor instead of giving
                            ' infinity, and CDec throws on values beyond the Decimal range;
                            ' EzCal_StrVal shows either as ERROR.
                            Num1(i1) = CDec(Num1(i1 - 1)) / CDec(Num1(i1))
                            strArr2(i1) = strArr2(i1 - 1)
                            Num1(i1 - 1) = 0.0#
                            strArr2(i1 - 1) = "+"
                    End Select
                Next i1

                'Sum
                For i1 = 1 To i2
                    ' Only + and - remain once every * and / is folded away. For +2+3*4-6/2, the
                    ' earlier pass leaves 2, +0, +12, +0, -3, and the sum is 11.
                    strTmp3 = strArr2(i1)
                    Select Case strTmp3
                        Case "+"
                            Final_V = Final_V + CDec(Num1(i1))
                        Case "-"
                            Final_V = Final_V - CDec(Num1(i1))
                    End Select
                Next i1
            End If
        End If
        EzCal_cal1 = CStr(Final_V)
    End Function

    ''' <summary>
    ''' Asks for the first base, the second base and the height in three picks. Each pick may take
    ''' several entities, and the function returns (a+b)*h/2 as formula text, or an empty string
    ''' when any stage yields nothing. Several entities in one pick are added with '+' and
    ''' bracketed, so bases 3 and 2+1 with height 4 give (3+(2+1))*4/2.
    ''' </summary>
    Private Function EzCal_SelTrapezoidDim() As String
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        EzCal_SelTrapezoidDim = ""


        Dim Acol As AcadEntity
        Dim strTmp1 As String
        Dim strTmpD1, strTmpD2, strTmpD3 As String
        Dim iEntPos, iEntTot1, iEntTot2, iEntTot3 As Integer
        Dim dSaveTextValue As Double
        Dim strTotV1 As String
        Dim fUnitRate As Single

        ' useri2 picks the factor applied to dimension values: 1 gives 0.01, 2 gives 0.001, 3
        ' gives 1, and any other value falls back to 0.01. Values read from text are not scaled.
        Select Case Application.GetSystemVariable("useri2")
            Case 1
                fUnitRate = 0.01
            Case 2
                fUnitRate = 0.001
            Case 3
                fUnitRate = 1
            Case Else
                fUnitRate = 0.01       '單位轉換
        End Select
        ' From here on, a runtime error is skipped and the next statement runs, so an error in a
        ' pick or in an entity property does not end the function.
        On Error Resume Next

        ' An existing ss1 set is deleted first because SelectionSets.Add fails on a name already
        ' in use. Assigning Count to the index ends the loop once that set is found.
        For iEntPos = 0 To Thisdrawing.SelectionSets.Count - 1
            If Thisdrawing.SelectionSets.Item(iEntPos).Name = "ss1" Then
                sSLast = Thisdrawing.SelectionSets.Item(iEntPos)
                sSLast.Delete()
                iEntPos = Thisdrawing.SelectionSets.Count
            End If
        Next

        sSLast = Thisdrawing.SelectionSets.Add("ss1")
        sSLast.Clear()

        ed.WriteMessage(vbLf & "梯形第一底邊尺寸線(可複選)")

        sSLast.SelectOnScreen()

        strTmpD1 = ""
        strTmpD2 = ""
        strTmpD3 = ""
        EzCal_SelTrapezoidDim = ""

        iEntTot1 = 0
        iEntTot2 = 0
        iEntPos = 0

        For Each Acol In sSLast
            ' Only rotated and aligned dimensions, text and mtext count. Other picked entities
            ' neither add a value nor raise the count.
            If (Acol.ObjectName = "AcDbRotatedDimension" Or Acol.ObjectName = "AcDbAlignedDimension") Then
                iEntPos = iEntPos + 1
                ' Val reads only a leading number. An override such as 120 cm gives 120, scaled
                ' like a measurement, while an override with no leading number falls back to
                ' Measurement. Either value is formatted with iGDimDec decimals.
                If Acol.TextOverride <> "" And Not (Val(Acol.TextOverride) = 0) Then
                    strTmpD1 = Thisdrawing.Utility.RealToString(Val(Acol.TextOverride) * fUnitRate, AcUnits.acDecimal, iGDimDec)
                Else
                    strTmpD1 = Thisdrawing.Utility.RealToString(Acol.Measurement * fUnitRate, AcUnits.acDecimal, iGDimDec)
                End If

                If iEntPos = 1 Then
                    strTmpD2 = strTmpD1
                Else
                    strTmpD2 = strTmpD2 & "+" & strTmpD1
                End If

            End If
            If (Acol.ObjectName = "AcDbText") Or (Acol.ObjectName = "AcDbMText") Then
                iEntPos = iEntPos + 1
                ' A picked text counts by the number at its start. Text without a leading number
                ' adds 0 but still raises the count.
                dSaveTextValue = Val(Acol.TextString)
                strTmpD1 = dSaveTextValue.ToString

                If iEntPos = 1 Then
                    strTmpD2 = strTmpD1
                Else
                    strTmpD2 = strTmpD2 & "+" & strTmpD1
                End If
            End If
        Next

        ' The second stage runs only when the first counted at least one entity. iEntTot1 keeps
        ' that count to decide the brackets later.
        If iEntPos > 0 Then
            iEntTot1 = iEntPos
            ' The same set is cleared and filled again for the next stage.
            sSLast.Clear()
            ed.WriteMessage(vbLf & "梯形第二底邊尺寸線(可複選)")


            sSLast.SelectOnScreen()

            iEntPos = 0
            For Each Acol In sSLast
                If (Acol.ObjectName = "AcDbRotatedDimension" Or Acol.ObjectName = "AcDbAlignedDimension") Then
                    iEntPos = iEntPos + 1
                    If Acol.TextOverride <> "" And Not (Val(Acol.TextOverride) = 0) Then
                        strTmpD1 = Thisdrawing.Utility.RealToString(Val(Acol.TextOverride) * fUnitRate, AcUnits.acDecimal, iGDimDec)
                    Else
                        strTmpD1 = Thisdrawing.Utility.RealToString(Acol.Measurement * fUnitRate, AcUnits.acDecimal, iGDimDec)
                    End If

                    If iEntPos = 1 Then
                        strTmpD3 = strTmpD1
                    Else
                        strTmpD3 = strTmpD3 & "+" & strTmpD1
                    End If

                End If
                If (Acol.ObjectName = "AcDbText") Or (Acol.ObjectName = "AcDbMText") Then
                    iEntPos = iEntPos + 1
                    dSaveTextValue = Val(Acol.TextString)
                    strTmpD1 = dSaveTextValue.ToString

                    If iEntPos = 1 Then
                        strTmpD3 = strTmpD1
                    Else
                        strTmpD3 = strTmpD3 & "+" & strTmpD1
                    End If
                End If
            Next

            If iEntPos > 0 Then
                iEntTot2 = iEntPos
                sSLast.Clear()
                ed.WriteMessage(vbLf & "梯形高度尺寸線(可複選)")

                sSLast.SelectOnScreen()

                iEntPos = 0
                strTmp1 = ""
                For Each Acol In sSLast
                    If (Acol.ObjectName = "AcDbRotatedDimension" Or Acol.ObjectName = "AcDbAlignedDimension") Then
                        iEntPos = iEntPos + 1
                        If Acol.TextOverride <> "" And Not (Val(Acol.TextOverride) = 0) Then
                            strTmpD1 = Thisdrawing.Utility.RealToString(Val(Acol.TextOverride) * fUnitRate, AcUnits.acDecimal, iGDimDec)
                        Else
                            strTmpD1 = Thisdrawing.Utility.RealToString(Acol.Measurement * fUnitRate, AcUnits.acDecimal, iGDimDec)
                        End If

                        If iEntPos = 1 Then
                            strTmp1 = strTmpD1
                        Else
                            strTmp1 = strTmp1 & "+" & strTmpD1
                        End If

                    End If
                    If (Acol.ObjectName = "AcDbText") Or (Acol.ObjectName = "AcDbMText") Then
                        iEntPos = iEntPos + 1
                        dSaveTextValue = Val(Acol.TextString)
                        strTmpD1 = dSaveTextValue.ToString

                        If iEntPos = 1 Then
                            strTmp1 = strTmpD1
                        Else
                            strTmp1 = strTmp1 & "+" & strTmpD1
                        End If
                    End If
                Next

                If iEntPos > 0 Then
                    iEntTot3 = iEntPos
                    ' A single pick is used bare and several picks are bracketed. The outer
                    ' bracket around the two bases is always present, while the height is
                    ' bracketed only when it has more than one term.
                    If strTmpD2 <> "" And strTmpD3 <> "" And strTmp1 <> "" Then
                        If iEntTot1 = 1 Then
                            strTotV1 = "(" & strTmpD2
                        Else
                            strTotV1 = "((" & strTmpD2 & ")"
                        End If
                        If iEntTot2 = 1 Then
                            strTotV1 = strTotV1 & "+" & strTmpD3 & ")"
                        Else
                            strTotV1 = strTotV1 & "+(" & strTmpD3 & "))"
                        End If
                        If iEntTot3 = 1 Then
                            strTotV1 = strTotV1 & "*" & strTmp1 & "/2"
                        Else
                            strTotV1 = strTotV1 & "*(" & strTmp1 & ")/2"
                        End If
                        EzCal_SelTrapezoidDim = strTotV1
                    Else
                        EzCal_SelTrapezoidDim = ""
                    End If

                End If
            End If
        End If

        ' Releasing the set here means an update chosen next in the dialog finds no entities.
        sSLast = Nothing
        Acol = Nothing

    End Function

    ''' <summary>
    ''' Asks for base and height picks and returns base times height over two. Bases 3 and 2 with
    ''' height 4 give (3+2)*4/2. Picks are read as in EzCal_SelTrapezoidDim.
    ''' </summary>
    Private Function EzCal_SelTriangleDim() As String
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor


        Dim Acol As AcadEntity
        Dim strTmpD1, strTmpD2, strTmpD3 As String
        Dim iEntPos, iEntTot1, iEntTot2 As Integer
        Dim dSaveTextValue As Double
        Dim strTotV1 As String
        Dim fUnitRate As Single

        Select Case Application.GetSystemVariable("useri2")
            Case 1
                fUnitRate = 0.01
            Case 2
                fUnitRate = 0.001
            Case 3
                fUnitRate = 1
            Case Else
                fUnitRate = 0.01       '單位轉換
        End Select
        On Error Resume Next

        ' As in EzCal_SelTrapezoidDim, ss1 is dropped and made again before the first prompt.
        For iEntPos = 0 To Thisdrawing.SelectionSets.Count - 1
            If Thisdrawing.SelectionSets.Item(iEntPos).Name = "ss1" Then
                sSLast = Thisdrawing.SelectionSets.Item(iEntPos)
                sSLast.Delete()
                iEntPos = Thisdrawing.SelectionSets.Count
            End If
        Next

        sSLast = Thisdrawing.SelectionSets.Add("ss1")
        sSLast.Clear()
        ed.WriteMessage(vbLf & "三角形底邊尺寸線(可複選)")


        sSLast.SelectOnScreen()

        strTmpD1 = ""
        strTmpD2 = ""
        strTmpD3 = ""
        EzCal_SelTriangleDim = ""

        iEntTot1 = 0
        iEntTot2 = 0
        iEntPos = 0

        For Each Acol In sSLast
            If (Acol.ObjectName = "AcDbRotatedDimension" Or Acol.ObjectName = "AcDbAlignedDimension") Then
                iEntPos = iEntPos + 1
                If Acol.TextOverride <> "" And Not (Val(Acol.TextOverride) = 0) Then
                    strTmpD1 = Thisdrawing.Utility.RealToString(Val(Acol.TextOverride) * fUnitRate, AcUnits.acDecimal, iGDimDec)
                Else
                    strTmpD1 = Thisdrawing.Utility.RealToString(Acol.Measurement * fUnitRate, AcUnits.acDecimal, iGDimDec)
                End If

                If iEntPos = 1 Then
                    strTmpD2 = strTmpD1
                Else
                    strTmpD2 = strTmpD2 & "+" & strTmpD1
                End If

            End If
            If (Acol.ObjectName = "AcDbText") Or (Acol.ObjectName = "AcDbMText") Then
                iEntPos = iEntPos + 1
                dSaveTextValue = Val(Acol.TextString)
                strTmpD1 = dSaveTextValue.ToString

                If iEntPos = 1 Then
                    strTmpD2 = strTmpD1
                Else
                    strTmpD2 = strTmpD2 & "+" & strTmpD1
                End If
            End If
        Next

        ' The height is asked for only when the base stage counted something; otherwise the result
        ' stays empty.
        If iEntPos > 0 Then
            iEntTot1 = iEntPos
            sSLast.Clear()
            ed.WriteMessage(vbLf & "三角形高度尺寸線(可複選)")


            sSLast.SelectOnScreen()

            iEntPos = 0
            For Each Acol In sSLast
                If (Acol.ObjectName = "AcDbRotatedDimension" Or Acol.ObjectName = "AcDbAlignedDimension") Then
                    iEntPos = iEntPos + 1
                    If Acol.TextOverride <> "" And Not (Val(Acol.TextOverride) = 0) Then
                        strTmpD1 = Thisdrawing.Utility.RealToString(Val(Acol.TextOverride) * fUnitRate, AcUnits.acDecimal, iGDimDec)
                    Else
                        strTmpD1 = Thisdrawing.Utility.RealToString(Acol.Measurement * fUnitRate, AcUnits.acDecimal, iGDimDec)
                    End If

                    If iEntPos = 1 Then
                        strTmpD3 = strTmpD1
                    Else
                        strTmpD3 = strTmpD3 & "+" & strTmpD1
                    End If

                End If
                If (Acol.ObjectName = "AcDbText") Or (Acol.ObjectName = "AcDbMText") Then
                    iEntPos = iEntPos + 1
                    dSaveTextValue = Val(Acol.TextString)
                    strTmpD1 = dSaveTextValue.ToString

                    If iEntPos = 1 Then
                        strTmpD3 = strTmpD1
                    Else
                        strTmpD3 = strTmpD3 & "+" & strTmpD1
                    End If
                End If
            Next

            If iEntPos > 0 Then
                iEntTot2 = iEntPos
                ' A single base is used bare, as in 5*4/2. Several heights are added inside a
                ' bracket before the /2, so heights 2 and 3 give *(2+3)/2.
                If strTmpD2 <> "" And strTmpD3 <> "" Then
                    If iEntTot1 = 1 Then
                        strTotV1 = strTmpD2
                    Else
                        strTotV1 = "(" & strTmpD2 & ")"
                    End If
                    If iEntTot2 = 1 Then
                        strTotV1 = strTotV1 & "*" & strTmpD3 & "/2"
                    Else
                        strTotV1 = strTotV1 & "*(" & strTmpD3 & ")/2"

                    End If
                    EzCal_SelTriangleDim = strTotV1

                Else
                    EzCal_SelTriangleDim = ""
                End If
            End If

        End If
        sSLast = Nothing
        Acol = Nothing

    End Function

    ''' <summary>
    ''' Works like EzCal_SelTriangleDim without the /2, so bases 3 and 2 with height 4 give (3+2)*4.
    ''' </summary>
    Private Function EzCal_SelRectDim() As String

        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor


        Dim Acol As AcadEntity
        Dim strTmpD1, strTmpD2, strTmpD3 As String
        Dim iEntPos, iEntTot1, iEntTot2 As Integer
        Dim dSaveTextValue As Double
        Dim strTotV1 As String
        Dim fUnitRate As Single

        Select Case Application.GetSystemVariable("useri2")
            Case 1
                fUnitRate = 0.01
            Case 2
                fUnitRate = 0.001
            Case 3
                fUnitRate = 1
            Case Else
                fUnitRate = 0.01       '單位轉換
        End Select
        On Error Resume Next

        ' As in the other pickers, any old ss1 set is removed so that Add can create it again.
        For iEntPos = 0 To Thisdrawing.SelectionSets.Count - 1
            If Thisdrawing.SelectionSets.Item(iEntPos).Name = "ss1" Then
                sSLast = Thisdrawing.SelectionSets.Item(iEntPos)
                sSLast.Delete()
                iEntPos = Thisdrawing.SelectionSets.Count
            End If
        Next

        sSLast = Thisdrawing.SelectionSets.Add("ss1")
        sSLast.Clear()

        ed.WriteMessage(vbLf & "矩形底邊尺寸線(可複選)")

        sSLast.SelectOnScreen()

        strTmpD1 = ""
        strTmpD2 = ""
        strTmpD3 = ""
        EzCal_SelRectDim = ""

        iEntTot1 = 0
        iEntTot2 = 0
        iEntPos = 0

        For Each Acol In sSLast
            If (Acol.ObjectName = "AcDbRotatedDimension" Or Acol.ObjectName = "AcDbAlignedDimension") Then
                iEntPos = iEntPos + 1
                If Acol.TextOverride <> "" And Not (Val(Acol.TextOverride) = 0) Then
                    strTmpD1 = Thisdrawing.Utility.RealToString(Val(Acol.TextOverride) * fUnitRate, AcUnits.acDecimal, iGDimDec)
                Else
                    strTmpD1 = Thisdrawing.Utility.RealToString(Acol.Measurement * fUnitRate, AcUnits.acDecimal, iGDimDec)
                End If

                If iEntPos = 1 Then
                    strTmpD2 = strTmpD1
                Else
                    strTmpD2 = strTmpD2 & "+" & strTmpD1
                End If

            End If
            If (Acol.ObjectName = "AcDbText") Or (Acol.ObjectName = "AcDbMText") Then
                iEntPos = iEntPos + 1
                dSaveTextValue = Val(Acol.TextString)
                strTmpD1 = dSaveTextValue.ToString

                If iEntPos = 1 Then
                    strTmpD2 = strTmpD1
                Else
                    strTmpD2 = strTmpD2 & "+" & strTmpD1
                End If
            End If
        Next

        ' The height stage runs only when the base stage counted at least one entity.
        If iEntPos > 0 Then
            iEntTot1 = iEntPos
            sSLast.Clear()
            ed.WriteMessage(vbLf & "矩形高度尺寸線(可複選) ")

            sSLast.SelectOnScreen()

            iEntPos = 0
            For Each Acol In sSLast
                If (Acol.ObjectName = "AcDbRotatedDimension" Or Acol.ObjectName = "AcDbAlignedDimension") Then
                    iEntPos = iEntPos + 1
                    If Acol.TextOverride <> "" And Not (Val(Acol.TextOverride) = 0) Then
                        strTmpD1 = Thisdrawing.Utility.RealToString(Val(Acol.TextOverride) * fUnitRate, AcUnits.acDecimal, iGDimDec)
                    Else
                        strTmpD1 = Thisdrawing.Utility.RealToString(Acol.Measurement * fUnitRate, AcUnits.acDecimal, iGDimDec)
                    End If

                    If iEntPos = 1 Then
                        strTmpD3 = strTmpD1
                    Else
                        strTmpD3 = strTmpD3 & "+" & strTmpD1
                    End If

                End If
                If (Acol.ObjectName = "AcDbText") Or (Acol.ObjectName = "AcDbMText") Then
                    iEntPos = iEntPos + 1
                    dSaveTextValue = Val(Acol.TextString)
                    strTmpD1 = dSaveTextValue.ToString

                    If iEntPos = 1 Then
                        strTmpD3 = strTmpD1
                    Else
                        strTmpD3 = strTmpD3 & "+" & strTmpD1
                    End If
                End If
            Next

            If iEntPos > 0 Then
                iEntTot2 = iEntPos
                ' Both stages must yield text. The result is the product of the two sums, so one
                ' base of 5 with heights 2 and 3 gives 5*(2+3).
                If strTmpD2 <> "" And strTmpD3 <> "" Then
                    If iEntTot1 = 1 Then
                        strTotV1 = strTmpD2
                    Else
                        strTotV1 = "(" & strTmpD2 & ")"
                    End If
                    If iEntTot2 = 1 Then
                        strTotV1 = strTotV1 & "*" & strTmpD3
                    Else
                        strTotV1 = strTotV1 & "*(" & strTmpD3 & ")"


                    End If
                    EzCal_SelRectDim = strTotV1

                Else
                    EzCal_SelRectDim = ""
                End If
            End If
        End If

        ' Cleared like the other pickers, so a later update has no set to act on.
        sSLast = Nothing
        Acol = Nothing

    End Function

    ''' <summary>
    ''' Writes sEzCal_TextCont back into the entities of the last text pick, one line per entity.
    ''' Line n goes to the nth entity of sSLast, counting the entities in set order whatever their
    ''' type. Lines end at carriage returns, line feeds are dropped, and an empty line leaves its
    ''' entity unchanged.
    ''' </summary>
    Private Sub EzCal_UpDateText()

        Dim i1 As Integer
        Dim bFound As Boolean
        Dim Acol As AcadEntity
        Dim iPos2, iPos3 As Integer
        Dim strTmp1 As String

        ' TypeName gives 'Nothing' while no set is held. Without an earlier text pick, or with
        ' empty text, nothing is written.
        If TypeName(sSLast) <> "Nothing" And sEzCal_TextCont <> "" Then

            iPos2 = 0
            For Each Acol In sSLast
                iPos2 = iPos2 + 1
                strTmp1 = ""
                iPos3 = 0
                bFound = False

                ' Counts carriage returns up to the one that closes line iPos2, then stops. For
                ' 10, 20 and 30 on three lines, the second entity stops at the second return
                ' holding 20.
                For i1 = 1 To Len(sEzCal_TextCont)
                    If Mid(sEzCal_TextCont, i1, 1) = vbCr Then
                        iPos3 = iPos3 + 1
                        If iPos3 = iPos2 Then
                            i1 = Len(sEzCal_TextCont)
                            bFound = True
                        Else
                            strTmp1 = ""
                        End If
                    Else
                        If Mid(sEzCal_TextCont, i1, 1) = vbLf Then
                        Else
                            strTmp1 = strTmp1 + Mid(sEzCal_TextCont, i1, 1)
                        End If
                    End If
                Next i1

                ' The last line has no return after it, so it is matched here: the third entity in
                ' that example gets 30.
                If bFound = False And strTmp1 <> "" Then
                    iPos3 = iPos3 + 1
                    If iPos2 = iPos3 Then
                        bFound = True
                    End If
                End If

                If bFound And strTmp1 <> "" Then
                    ' Text and mtext take the line as their whole string. A dimension that has an
                    ' override gets the line as its new override.
                    If Acol.ObjectName = "AcDbText" Or Acol.ObjectName = "AcDbMText" Then
                        Acol.TextString = strTmp1
                    Else
                        If Acol.TextOverride <> "" Then
                            Acol.TextOverride = strTmp1
                        Else
                            Acol.Measurement = Val(strTmp1)
                        End If
                    End If
                End If
            Next

        End If
    End Sub


    ''' <summary>
    ''' Asks for an insertion point. When one is given, it stores the point in the LASTPOINT system
    ''' variable and the text in USERS5, then sends the LISP expression (ezcal_dllnewtext) to the
    ''' command line. The text is the formula followed by '=' and the result when sEzCal_CalText has
    ''' one, so 3*4 and 12 give 3*4=12.
    ''' </summary>
    Private Sub EzCal_WriteText()
        Dim apt(2) As Double
        Dim bPicked As Boolean
        Dim TmpStr2 As String

        bPicked = False
        ' A cancelled GetPoint raises an error that is skipped and leaves pt unset. The TypeName
        ' test then treats that as no pick.
        On Error Resume Next
        Dim pt = Thisdrawing.Utility.GetPoint(, "\n字串位置 ??")
        If TypeName(pt) = "Double()" Then
            bPicked = True
            apt = pt
        Else
            bPicked = False
        End If


        If bPicked Then
            If sEzCal_CalText <> "" Then
                TmpStr2 = sEzCal_TextCont + "=" + sEzCal_CalText
            Else
                TmpStr2 = sEzCal_TextCont
            End If

            Thisdrawing.SetVariable("lastpoint", apt)
            Thisdrawing.SetVariable("users5", TmpStr2)
            Thisdrawing.SendCommand("(ezcal_dllnewtext) ")

        End If

    End Sub

    ''' <summary>
    ''' Lets the user pick entities and gathers a string from each text, mtext or rotated dimension
    ''' into sEzCal_SelectTextCont, filtered by the option flags. The set stays in sSLast
    ''' afterwards, so EzCal_UpDateText can write back into the same entities.
    ''' </summary>
    Private Sub EzCal_SelText()

        Dim Acol As AcadEntity
        Dim sSelReturn, strTmp1, TmpStr1 As String
        Dim iEntPos, iPos, iPos2 As Integer

        ' Any old ss1 set is removed first so that Add can create it again.
        For iEntPos = 0 To Thisdrawing.SelectionSets.Count - 1
            If Thisdrawing.SelectionSets.Item(iEntPos).Name = "ss1" Then
                sSLast = Thisdrawing.SelectionSets.Item(iEntPos)
                sSLast.Delete()
                iEntPos = Thisdrawing.SelectionSets.Count
            End If
        Next

        sSLast = Thisdrawing.SelectionSets.Add("ss1")
        sSLast.Clear()
        sSLast.SelectOnScreen()

        ' Replaced rather than appended: each text pick starts the collected text anew.
        sEzCal_SelectTextCont = ""
        For Each Acol In sSLast
            If Acol.ObjectName = "AcDbText" Or Acol.ObjectName = "AcDbMText" Or Acol.ObjectName = "AcDbRotatedDimension" Then
                If Acol.ObjectName = "AcDbText" Or Acol.ObjectName = "AcDbMText" Then
                    ' Text gives its full string, unparsed. Dimension values here are not
                    ' multiplied by the useri2 factor that the area pickers apply.
                    sSelReturn = Acol.TextString
                Else
                    ' As in the area pickers, an override counts only when its leading number is
                    ' not zero, so <> or plain words give the measurement.
                    If Acol.TextOverride <> "" And Not (Val(Acol.TextOverride) = 0) Then
                        sSelReturn = Thisdrawing.Utility.RealToString(Val(Acol.TextOverride), AcUnits.acDecimal, iGDimDec)
                    Else
                        sSelReturn = Acol.Measurement
                    End If
                End If

                ' Keeps what follows the last '=', or the whole string when there is no '='. It
                ' then keeps only digits, +, - and '.', stopping at the first '%'. So 3*4=12.5%
                ' gives 12.5 and L=1,200 gives 1200, and a result whose Val is 0 becomes 0.
                If bEzCal_GetRight Then
                    '公式 = 號的後面數字 
                    TmpStr1 = sSelReturn
                    sSelReturn = ""
                    For iPos = Len(TmpStr1) To 1 Step -1
                        If Mid(TmpStr1, iPos, 1) <> "=" Then
                            sSelReturn = Mid(TmpStr1, iPos, 1) & sSelReturn
                        Else
                            iPos = 1
                        End If
                    Next

                    TmpStr1 = sSelReturn
                    sSelReturn = ""
                    For iPos = 1 To Len(TmpStr1)
                        Select Case Asc(Mid(TmpStr1, iPos, 1))
                            Case 37     '% 
                                iPos = Len(TmpStr1)
                            Case 43     '+ 
                                sSelReturn = sSelReturn & Mid(TmpStr1, iPos, 1)
                            Case 45     '- 
                                sSelReturn = sSelReturn & Mid(TmpStr1, iPos, 1)
                            Case 46     '. 
                                sSelReturn = sSelReturn & Mid(TmpStr1, iPos, 1)
                            Case Else
                                If Asc(Mid(TmpStr1, iPos, 1)) > 47 And Asc(Mid(TmpStr1, iPos, 1)) < 58 Then
                                    sSelReturn = sSelReturn & Mid(TmpStr1, iPos, 1)
                                End If
                        End Select
                    Next
                    If Val(sSelReturn) = 0 Then
                        sSelReturn = "0"
                    End If
                End If

                ' Keeps the text before the first '='. After GetRight no '=' is left, so with both
                ' flags set the GetRight result passes through unchanged.
                If bEzCal_GetLeft Then
                    '公式 = 號的前面全部文字 
                    TmpStr1 = sSelReturn
                    sSelReturn = ""
                    For iPos = 1 To Len(TmpStr1)
                        If Mid(TmpStr1, iPos, 1) <> "=" Then
                            sSelReturn = sSelReturn + Mid(TmpStr1, iPos, 1)
                        Else
                            iPos = Len(TmpStr1)
                        End If
                    Next
                End If

                ' Drops every character except digits, +, - and '.', including * and /, so L=2.5m
                ' gives 2.5. iEntPos is free for reuse as the index here.
                If bEzCal_CalNumOnly Then
                    '只保留數字、+-號與小數點 
                    TmpStr1 = sSelReturn
                    sSelReturn = ""
                    For iEntPos = 1 To Len(TmpStr1)
                        iPos = Asc(Mid(TmpStr1, iEntPos, 1))
                        If iPos > 47 And iPos < 58 Then
                            sSelReturn = sSelReturn & Mid(TmpStr1, iEntPos, 1)
                        Else
                            If iPos = 43 Then
                                sSelReturn = sSelReturn & Mid(TmpStr1, iEntPos, 1)
                            End If
                            If iPos = 45 Then
                                sSelReturn = sSelReturn & Mid(TmpStr1, iEntPos, 1)
                            End If
                            If iPos = 46 Then
                                sSelReturn = sSelReturn & Mid(TmpStr1, iEntPos, 1)
                            End If
                        End If
                    Next
                End If

                ' Makes each entry start with a sign so that entries can be joined: 12 becomes +12
                ' and -5 stays as it is. A lone + or - is dropped, and an entry that opens with *
                ' or / is dropped whole. An empty entry reaches Case Else and becomes a lone +.
                If bEzCal_PreWithAdd Then
                    '公式前面無符號，則加上+號 
                    strTmp1 = Mid(sSelReturn, 1, 1)
                    Select Case strTmp1
                        Case "-"
                            If Len(sSelReturn) = 1 Then
                                sSelReturn = ""
                            Else
                                sSelReturn = "-" + Mid(sSelReturn, 2, Len(sSelReturn) - 1)
                            End If
                        Case "+"
                            If Len(sSelReturn) = 1 Then
                                sSelReturn = ""
                            End If
                        Case "*"
                            sSelReturn = ""
                        Case "/"
                            sSelReturn = ""
                        Case Else
                            sSelReturn = "+" + sSelReturn
                    End Select
                End If

                ' Only non-empty entries are appended. With FoLWithLF set, each entry is followed
                ' by CR LF, the layout that EzCal_UpDateText splits on.
                iPos2 = Len(sSelReturn)
                If iPos2 > 0 Then
                    sEzCal_SelectTextCont = sEzCal_SelectTextCont + sSelReturn
                    If bEzCal_FoLWithLF Then
                        sEzCal_SelectTextCont = sEzCal_SelectTextCont & vbCrLf
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Cleans a formula text and evaluates it. Returns the value formatted with iGSumDec decimals,
    ''' or the word ERROR.
    ''' </summary>
    Public Function EzCal_StrVal(ByVal S1 As String) As String
        Dim strTmp1 As String
        Dim iPos1, iPos2, iPos3 As Integer
        Dim dCtl1 As Double

        iPos2 = Len(S1)
        strTmp1 = ""
        ' At each CR or LF, the text gathered so far is trimmed and the break itself is dropped,
        ' so lines run together: 1+2 on one line and +3 on the next give 1+2+3.
        For iPos1 = 1 To iPos2
            If Asc(Mid(S1, iPos1, 1)) = 13 Or Asc(Mid(S1, iPos1, 1)) = 10 Then
                strTmp1 = Trim(strTmp1)
            Else
                strTmp1 = strTmp1 + Mid(S1, iPos1, 1)
            End If
        Next iPos1
        S1 = strTmp1
        strTmp1 = ""
        ' Codes 40 to 57 cover ( ) * + , - . / and the digits. The comma (44) is dropped, so 1,200
        ' reads as 1200. x and X (120 and 88) are kept for EzCal_StrToVal to read as *. Spaces,
        ' letters and every other character are removed.
        For iPos1 = 1 To Len(S1)
            iPos3 = Asc(Mid(S1, iPos1, 1))
            If iPos3 > 39 And iPos3 < 58 Then
                If iPos3 = 44 Then
                Else
                    strTmp1 = strTmp1 & Mid(S1, iPos1, 1)
                End If
            Else
                If iPos3 = 120 Then
                    strTmp1 = strTmp1 & Mid(S1, iPos1, 1)
                End If
                If iPos3 = 88 Then
                    strTmp1 = strTmp1 & Mid(S1, iPos1, 1)
                End If
            End If
        Next iPos1
        ' Catching ArithmeticException maps these failures onto the same sentinel that a failed
        ' check returns, so both end as ERROR.
        Try
            dCtl1 = EzCal_StrToVal(strTmp1)
        Catch ex As ArithmeticException
            dCtl1 = -987654321.123456
        End Try
        If dCtl1 = -987654321.123456 Then
            EzCal_StrVal = "ERROR"
        Else
            EzCal_StrVal = Thisdrawing.Utility.RealToString(dCtl1, AcUnits.acDecimal, iGSumDec)
        End If
    End Function


End Module
