Option Explicit On
Option Compare Binary

Imports Microsoft.VisualBasic
Imports Autodesk
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.ApplicationServices
Imports System
Imports System.IO.Directory
Imports System.Math
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application


Partial Public Class EzUserLib
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Shows the picture for grid slot iSeq (1 to 50) from the file named by prefix sS1 and the
   ''' current page. Any other iSeq matches no Case, so no control changes, though the file check
   ''' still runs. The slot's back colour is set whether or not a picture is found.
   ''' </summary>
   Private Sub DispImage_LoadPicture(iSeq As Integer, sS1 As String)
      ' Full path of one picture: the prefix built by DispImage, the running file number, then
      ' ".wmf". With page 3, iImageFunNum 50 and slot 7, the number is (3 - 1) × 50 + 7 = 107, so
      ' the name ends in "-107.wmf".
      Dim sS2 As String
      ' Result of the existence check; it alone decides whether this call loads a picture or only
      ' sets the slot's colour.
      Dim bS1 As Boolean
      ' The file number runs on across pages and has no zero padding. On page 1, slots 1 to 50
      ' read files 1 to 50. On page 2, slot 3 reads file iImageFunNum + 3. If iImageFunNum is
      ' larger than 50, the file numbers between pages are never shown; if it is smaller, pages
      ' overlap.
      sS2 = sS1 & CStr((igEzUserLibCurPage - 1) * PJTCnst.iImageFunNum + iSeq) & ".wmf"
      '---------------------------------------------------------------------
      bS1 = EzFileDir.bgEzFile_FileExist(sS2)
      ' When the file is missing, the slot's current Image is kept. A page with fewer files
      ' therefore shows the previous page's pictures in those slots unless ClearImage ran first.
      If bS1 Then
         ' Slot n is PictureBox n. In the layouts, slot n sits in column (n - 1) \ 5 + 1 and
         ' picture row (n - 1) Mod 5 + 1, so slot 13 is column 3, row 3.
         Select Case iSeq
            ' Slot 1 is the top box of the first column, the top-left corner of the grid.
            Case 1
               ' Image.FromFile keeps the file open for as long as the Image object lives. It
               ' still throws if the file exists but is not a readable image; the existence check
               ' above only rules out a missing file.
               PictureBox1.Image = Image.FromFile(sS2)
               ' The colour line runs only after FromFile returns. If loading throws, this slot
               ' keeps both its old picture and its old colour, and the exception leaves the
               ' method.
               PictureBox1.BackColor = LPictureColor
            ' Slot 2 is the second picture row of the first column; on page 1 it reads file 2.
            Case 2
               PictureBox2.Image = Image.FromFile(sS2)
               PictureBox2.BackColor = LPictureColor
            Case 3
               PictureBox3.Image = Image.FromFile(sS2)
               PictureBox3.BackColor = LPictureColor
            Case 4
               PictureBox4.Image = Image.FromFile(sS2)
               PictureBox4.BackColor = LPictureColor
            Case 5
               PictureBox5.Image = Image.FromFile(sS2)
               PictureBox5.BackColor = LPictureColor
            ' Slot 6 opens the second column in the top picture row; on page 2 with iImageFunNum
            ' 50 it reads file 56.
            Case 6
               PictureBox6.Image = Image.FromFile(sS2)
               PictureBox6.BackColor = LPictureColor
            Case 7
               PictureBox7.Image = Image.FromFile(sS2)
               PictureBox7.BackColor = LPictureColor
            Case 8
               PictureBox8.Image = Image.FromFile(sS2)
               PictureBox8.BackColor = LPictureColor
            Case 9
               PictureBox9.Image = Image.FromFile(sS2)
               PictureBox9.BackColor = LPictureColor
            ' Slot 10 is the fifth picture row of the second column, directly above the bottom
            ' control row.
            Case 10
               PictureBox10.Image = Image.FromFile(sS2)
               PictureBox10.BackColor = LPictureColor
            ' Slot 11 starts the third column.
            Case 11
               PictureBox11.Image = Image.FromFile(sS2)
               PictureBox11.BackColor = LPictureColor
            Case 12
               PictureBox12.Image = Image.FromFile(sS2)
               PictureBox12.BackColor = LPictureColor
            Case 13
               PictureBox13.Image = Image.FromFile(sS2)
               PictureBox13.BackColor = LPictureColor
            ' Slot 14 is column 3, picture row 4.
            Case 14
               PictureBox14.Image = Image.FromFile(sS2)
               PictureBox14.BackColor = LPictureColor
            Case 15
               PictureBox15.Image = Image.FromFile(sS2)
               PictureBox15.BackColor = LPictureColor
            ' Slot 16 starts the fourth column; page 3 with iImageFunNum 50 reads file 116 here.
            Case 16
               PictureBox16.Image = Image.FromFile(sS2)
               PictureBox16.BackColor = LPictureColor
            Case 17
               PictureBox17.Image = Image.FromFile(sS2)
               PictureBox17.BackColor = LPictureColor
            Case 18
               PictureBox18.Image = Image.FromFile(sS2)
               PictureBox18.BackColor = LPictureColor
            Case 19
               PictureBox19.Image = Image.FromFile(sS2)
               PictureBox19.BackColor = LPictureColor
            Case 20
               PictureBox20.Image = Image.FromFile(sS2)
               PictureBox20.BackColor = LPictureColor
            ' Slot 21 starts the fifth column, the last column of the left half.
            Case 21
               PictureBox21.Image = Image.FromFile(sS2)
               PictureBox21.BackColor = LPictureColor
            Case 22
               PictureBox22.Image = Image.FromFile(sS2)
               PictureBox22.BackColor = LPictureColor
            Case 23
               PictureBox23.Image = Image.FromFile(sS2)
               PictureBox23.BackColor = LPictureColor
            Case 24
               PictureBox24.Image = Image.FromFile(sS2)
               PictureBox24.BackColor = LPictureColor
            Case 25
               PictureBox25.Image = Image.FromFile(sS2)
               PictureBox25.BackColor = LPictureColor
            ' Slot 26 starts the sixth column, so from here on the boxes are in the right half of
            ' the grid.
            Case 26
               PictureBox26.Image = Image.FromFile(sS2)
               PictureBox26.BackColor = LPictureColor
            Case 27
               PictureBox27.Image = Image.FromFile(sS2)
               PictureBox27.BackColor = LPictureColor
            Case 28
               PictureBox28.Image = Image.FromFile(sS2)
               PictureBox28.BackColor = LPictureColor
            Case 29
               PictureBox29.Image = Image.FromFile(sS2)
               PictureBox29.BackColor = LPictureColor
            Case 30
               PictureBox30.Image = Image.FromFile(sS2)
               PictureBox30.BackColor = LPictureColor
            Case 31
               PictureBox31.Image = Image.FromFile(sS2)
               PictureBox31.BackColor = LPictureColor
            Case 32
               PictureBox32.Image = Image.FromFile(sS2)
               PictureBox32.BackColor = LPictureColor
            ' Slot 33 is column 7, picture row 3.
            Case 33
               PictureBox33.Image = Image.FromFile(sS2)
               PictureBox33.BackColor = LPictureColor
            Case 34
               PictureBox34.Image = Image.FromFile(sS2)
               PictureBox34.BackColor = LPictureColor
            Case 35
               PictureBox35.Image = Image.FromFile(sS2)
               PictureBox35.BackColor = LPictureColor
            Case 36
               PictureBox36.Image = Image.FromFile(sS2)
               PictureBox36.BackColor = LPictureColor
            ' Slot 37 is column 8, picture row 2.
            Case 37
               PictureBox37.Image = Image.FromFile(sS2)
               PictureBox37.BackColor = LPictureColor
            Case 38
               PictureBox38.Image = Image.FromFile(sS2)
               PictureBox38.BackColor = LPictureColor
            Case 39
               PictureBox39.Image = Image.FromFile(sS2)
               PictureBox39.BackColor = LPictureColor
            Case 40
               PictureBox40.Image = Image.FromFile(sS2)
               PictureBox40.BackColor = LPictureColor
            ' Slot 41 starts the ninth column.
            Case 41
               PictureBox41.Image = Image.FromFile(sS2)
               PictureBox41.BackColor = LPictureColor
            Case 42
               PictureBox42.Image = Image.FromFile(sS2)
               PictureBox42.BackColor = LPictureColor
            Case 43
               PictureBox43.Image = Image.FromFile(sS2)
               PictureBox43.BackColor = LPictureColor
            Case 44
               PictureBox44.Image = Image.FromFile(sS2)
               PictureBox44.BackColor = LPictureColor
            Case 45
               PictureBox45.Image = Image.FromFile(sS2)
               PictureBox45.BackColor = LPictureColor
            ' Slot 46 starts the tenth and last column.
            Case 46
               PictureBox46.Image = Image.FromFile(sS2)
               PictureBox46.BackColor = LPictureColor
            Case 47
               PictureBox47.Image = Image.FromFile(sS2)
               PictureBox47.BackColor = LPictureColor
            Case 48
               PictureBox48.Image = Image.FromFile(sS2)
               PictureBox48.BackColor = LPictureColor
            Case 49
               PictureBox49.Image = Image.FromFile(sS2)
               PictureBox49.BackColor = LPictureColor
            ' Slot 50 is the bottom box of the tenth column and the last file of each page: on
            ' page 2 with iImageFunNum 50 it reads file 100.
            Case 50
               PictureBox50.Image = Image.FromFile(sS2)
               PictureBox50.BackColor = LPictureColor
         End Select
      Else
         ' No file for this slot: only the back colour is set, so empty slots look the same as
         ' filled ones apart from the picture.
         Select Case iSeq
            ' This list matches the one above except for the FromFile line, so a slot added to the
            ' grid needs a case in both lists.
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
            ' Slot 10, like every fifth slot, is at the bottom of its column.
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
            ' Slot 26 onward is the right half of the grid; the same colour rule applies there as
            ' on the left.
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
               ' Slot 50 closes the list; with page 1 and iImageFunNum 50, a missing file 50
               ' leaves this last box with its colour only.
               PictureBox50.BackColor = LPictureColor
         End Select

      End If

   End Sub

   ''' <summary>
   ''' Fills all fifty slots for the current category (igEzUserLibCurCatNum) and page
   ''' (igEzUserLibCurPage). Each slot is loaded on its own, so the call order does not matter. The
   ''' calls must cover 1 to 50 to match the Case lists in DispImage_LoadPicture. Images are not
   ''' cleared here; call ClearImage first for a clean page.
   ''' </summary>
   Private Sub DispImage()
      ' Prefix shared by all fifty calls below; each call adds only its own file number and
      ' ".wmf".
      Dim sS1 As String
      ' Categories below 10 are padded to two digits in both the folder and the file prefix.
      ' Category 7 gives "usrlib07\ezu07-", category 12 gives "usrlib12\ezu12-", and a category of
      ' 100 or more gives three digits. Category 3, page 1, slot 5 therefore reads
      ' "usrlib03\ezu03-5.wmf" under the library path.
      If igEzUserLibCurCatNum < 10 Then
         ' PJTCnst.sFolderM1 goes between the library path and the folder name, and the category
         ' number is written twice, once for the folder and once for the file. Zero and negative
         ' categories also take this branch: 0 gives "usrlib00\ezu00-" and -1 gives
         ' "usrlib0-1\ezu0-1-".
         sS1 = sgEzUserLibPath & PJTCnst.sFolderM1 & "usrlib0" & CStr(igEzUserLibCurCatNum) & "\ezu0" & CStr(igEzUserLibCurCatNum) & "-"
      Else
         ' From 10 up no zero is added, so category 10 gives "usrlib10\ezu10-", while 9, one below
         ' the limit, still gives "usrlib09\ezu09-".
         sS1 = sgEzUserLibPath & PJTCnst.sFolderM1 & "usrlib" & CStr(igEzUserLibCurCatNum) & "\ezu" & CStr(igEzUserLibCurCatNum) & "-"
      End If
      '---------------------------------------------------------------------------------------
      DispImage_LoadPicture(1, sS1)
      ' Each call checks one file and loads at most one image, so a full page costs fifty
      ' existence checks and up to fifty loads. A missing file does not stop later slots. An
      ' unreadable file, however, throws out of DispImage, and the slots after it are not filled.
      DispImage_LoadPicture(2, sS1)
      DispImage_LoadPicture(3, sS1)
      DispImage_LoadPicture(4, sS1)
      ' The first five calls fill the first column from top to bottom; slot 6 begins the second
      ' column.
      DispImage_LoadPicture(5, sS1)
      DispImage_LoadPicture(6, sS1)
      DispImage_LoadPicture(7, sS1)
      DispImage_LoadPicture(8, sS1)
      DispImage_LoadPicture(9, sS1)
      DispImage_LoadPicture(10, sS1)
      DispImage_LoadPicture(11, sS1)
      DispImage_LoadPicture(12, sS1)
      DispImage_LoadPicture(13, sS1)
      DispImage_LoadPicture(14, sS1)
      DispImage_LoadPicture(15, sS1)
      DispImage_LoadPicture(16, sS1)
      DispImage_LoadPicture(17, sS1)
      DispImage_LoadPicture(18, sS1)
      DispImage_LoadPicture(19, sS1)
      DispImage_LoadPicture(20, sS1)
      DispImage_LoadPicture(21, sS1)
      DispImage_LoadPicture(22, sS1)
      DispImage_LoadPicture(23, sS1)
      DispImage_LoadPicture(24, sS1)
      ' Slot 25 closes the fifth column and with it the left half of the grid.
      DispImage_LoadPicture(25, sS1)
      ' Slots 26 to 50 fill columns 6 to 10.
      DispImage_LoadPicture(26, sS1)
      DispImage_LoadPicture(27, sS1)
      DispImage_LoadPicture(28, sS1)
      DispImage_LoadPicture(29, sS1)
      DispImage_LoadPicture(30, sS1)
      DispImage_LoadPicture(31, sS1)
      DispImage_LoadPicture(32, sS1)
      DispImage_LoadPicture(33, sS1)
      DispImage_LoadPicture(34, sS1)
      DispImage_LoadPicture(35, sS1)
      DispImage_LoadPicture(36, sS1)
      DispImage_LoadPicture(37, sS1)
      DispImage_LoadPicture(38, sS1)
      DispImage_LoadPicture(39, sS1)
      DispImage_LoadPicture(40, sS1)
      DispImage_LoadPicture(41, sS1)
      DispImage_LoadPicture(42, sS1)
      DispImage_LoadPicture(43, sS1)
      DispImage_LoadPicture(44, sS1)
      DispImage_LoadPicture(45, sS1)
      DispImage_LoadPicture(46, sS1)
      DispImage_LoadPicture(47, sS1)
      DispImage_LoadPicture(48, sS1)
      DispImage_LoadPicture(49, sS1)
      ' Last call. With iImageFunNum 40, this slot reads file 90 on page 2, while page 3 starts at
      ' file 81, so files 81 to 90 appear on both pages.
      DispImage_LoadPicture(50, sS1)
   End Sub

   ''' <summary>
   ''' Drops the picture from every slot but leaves BackColor as it is. Needed before DispImage
   ''' whenever the new page may have fewer files than the old one.
   ''' </summary>
   Private Sub ClearImage()
      ' After clearing, DispImage sets a picture only where a file exists, so boxes without a file
      ' show just their back colour.
      PictureBox1.Image = Nothing
      PictureBox2.Image = Nothing
      PictureBox3.Image = Nothing
      PictureBox4.Image = Nothing
      PictureBox5.Image = Nothing
      PictureBox6.Image = Nothing
      PictureBox7.Image = Nothing
      PictureBox8.Image = Nothing
      PictureBox9.Image = Nothing
      PictureBox10.Image = Nothing
      PictureBox11.Image = Nothing
      PictureBox12.Image = Nothing
      PictureBox13.Image = Nothing
      PictureBox14.Image = Nothing
      PictureBox15.Image = Nothing
      PictureBox16.Image = Nothing
      PictureBox17.Image = Nothing
      PictureBox18.Image = Nothing
      PictureBox19.Image = Nothing
      PictureBox20.Image = Nothing
      PictureBox21.Image = Nothing
      PictureBox22.Image = Nothing
      PictureBox23.Image = Nothing
      PictureBox24.Image = Nothing
      ' Boxes 1 to 25 make up the left five columns.
      PictureBox25.Image = Nothing
      ' Boxes 26 to 50 make up the right five columns.
      PictureBox26.Image = Nothing
      PictureBox27.Image = Nothing
      PictureBox28.Image = Nothing
      PictureBox29.Image = Nothing
      PictureBox30.Image = Nothing
      PictureBox31.Image = Nothing
      PictureBox32.Image = Nothing
      PictureBox33.Image = Nothing
      PictureBox34.Image = Nothing
      PictureBox35.Image = Nothing
      PictureBox36.Image = Nothing
      PictureBox37.Image = Nothing
      PictureBox38.Image = Nothing
      PictureBox39.Image = Nothing
      PictureBox40.Image = Nothing
      PictureBox41.Image = Nothing
      PictureBox42.Image = Nothing
      PictureBox43.Image = Nothing
      PictureBox44.Image = Nothing
      PictureBox45.Image = Nothing
      PictureBox46.Image = Nothing
      PictureBox47.Image = Nothing
      PictureBox48.Image = Nothing
      PictureBox49.Image = Nothing
      ' Box 50 is the last; a box added to the grid needs a line here as well as cases in
      ' DispImage_LoadPicture.
      PictureBox50.Image = Nothing
   End Sub

   ''' <summary>
   ''' Picks the layout with enough rows of category buttons for igEzUserLibTotCatNum.
   ''' </summary>
   Private Sub Layout_main()
      ' Limits are inclusive: exactly 10 categories still use one row, and 11 need two. A total of
      ' zero or below also falls into the one-row layout.
      If igEzUserLibTotCatNum <= 10 Then
         Layout_10()
      ElseIf igEzUserLibTotCatNum <= 20 Then
         ' 11 to 20 categories, for example 15, give two button rows.
         Layout_20()
      ElseIf igEzUserLibTotCatNum <= 30 Then
         ' 21 to 30 categories, for example 25, give three button rows.
         Layout_30()
      Else
         ' Every total above 30 ends here, including totals above 40, though Layout_40 makes no
         ' category button past Button40 visible.
         Layout_40()
      End If
   End Sub

   ''' <summary>
   ''' Layout for one row of category buttons. The picture boxes run down columns: 1 to 5 are the
   ''' first column, 6 to 10 the second, and so on for ten columns. So boxes 1, 6, 11 ... 46 share
   ''' the top row and 5, 10 ... 50 the fifth. The form height is not set here, so it keeps whatever
   ''' height it had before this call.
   ''' </summary>
   Private Sub Layout_10()
      ' Top of the row being placed, in pixels; each block below adds one picture height and one
      ' gap to it.
      Dim iTemp As Integer
      ' Buttons 11 to 40 are three more rows of ten; with one row all thirty are hidden.
      Button11.Visible = False
      ' None of the layouts sets Button1 to Button10, so they keep whatever visibility they
      ' already have.
      Button12.Visible = False
      Button13.Visible = False
      Button14.Visible = False
      Button15.Visible = False
      Button16.Visible = False
      Button17.Visible = False
      Button18.Visible = False
      Button19.Visible = False
      Button20.Visible = False
      Button21.Visible = False
      Button22.Visible = False
      Button23.Visible = False
      Button24.Visible = False
      Button25.Visible = False
      Button26.Visible = False
      Button27.Visible = False
      Button28.Visible = False
      Button29.Visible = False
      Button30.Visible = False
      Button31.Visible = False
      Button32.Visible = False
      Button33.Visible = False
      Button34.Visible = False
      Button35.Visible = False
      Button36.Visible = False
      Button37.Visible = False
      Button38.Visible = False
      Button39.Visible = False
      ' Hiding 11 to 40 here also undoes an earlier Layout_20, Layout_30 or Layout_40 on the same
      ' form.
      Button40.Visible = False
      '----------------------------------------------------------
      PictureBox1.Top = iImage_Top_1Row
      ' Only Top is changed. Each box keeps its Left, Width and Height, so the columns stay where
      ' they are and the rows move as a block.
      PictureBox6.Top = iImage_Top_1Row
      PictureBox11.Top = iImage_Top_1Row
      PictureBox16.Top = iImage_Top_1Row
      PictureBox21.Top = iImage_Top_1Row
      PictureBox26.Top = iImage_Top_1Row
      PictureBox31.Top = iImage_Top_1Row
      PictureBox36.Top = iImage_Top_1Row
      PictureBox41.Top = iImage_Top_1Row
      PictureBox46.Top = iImage_Top_1Row

      ' Each picture row sits one picture height plus one gap below the last. With a top of 100, a
      ' height of 60 and a gap of 4, the rows start at 100, 164, 228, 292 and 356. iTemp carries
      ' from row to row, so these blocks must stay in this order.
      iTemp = iImage_Top_1Row + iPictureBoxHigh + iButtonsVerGap
      ' Rows two to five each sit one step below the row before; changing the step moves every
      ' later row and the bottom controls.
      PictureBox2.Top = iTemp
      PictureBox7.Top = iTemp
      PictureBox12.Top = iTemp
      PictureBox17.Top = iTemp
      PictureBox22.Top = iTemp
      PictureBox27.Top = iTemp
      PictureBox32.Top = iTemp
      PictureBox37.Top = iTemp
      PictureBox42.Top = iTemp
      PictureBox47.Top = iTemp

      ' Third row: top + 2 × (height + gap), which is 228 in the example above.
      iTemp = iTemp + iPictureBoxHigh + iButtonsVerGap
      PictureBox3.Top = iTemp
      PictureBox8.Top = iTemp
      PictureBox13.Top = iTemp
      PictureBox18.Top = iTemp
      PictureBox23.Top = iTemp
      PictureBox28.Top = iTemp
      PictureBox33.Top = iTemp
      PictureBox38.Top = iTemp
      PictureBox43.Top = iTemp
      PictureBox48.Top = iTemp

      ' Fourth row: top + 3 × (height + gap), which is 292.
      iTemp = iTemp + iPictureBoxHigh + iButtonsVerGap
      PictureBox4.Top = iTemp
      PictureBox9.Top = iTemp
      PictureBox14.Top = iTemp
      PictureBox19.Top = iTemp
      PictureBox24.Top = iTemp
      PictureBox29.Top = iTemp
      PictureBox34.Top = iTemp
      PictureBox39.Top = iTemp
      PictureBox44.Top = iTemp
      PictureBox49.Top = iTemp

      ' Fifth row: top + 4 × (height + gap), which is 356.
      iTemp = iTemp + iPictureBoxHigh + iButtonsVerGap
      PictureBox5.Top = iTemp
      PictureBox10.Top = iTemp
      PictureBox15.Top = iTemp
      PictureBox20.Top = iTemp
      PictureBox25.Top = iTemp
      PictureBox30.Top = iTemp
      PictureBox35.Top = iTemp
      PictureBox40.Top = iTemp
      PictureBox45.Top = iTemp
      PictureBox50.Top = iTemp

      ' The bottom row of controls comes one more step below the fifth picture row: top + 5 ×
      ' (height + gap), 420 in the example above.
      iTemp = iTemp + iPictureBoxHigh + iButtonsVerGap
      ' Button41 to Button47 share the bottom control row in every layout, whatever the number of
      ' category button rows.
      Button41.Top = iTemp
      Button42.Top = iTemp
      Button43.Top = iTemp
      Button44.Top = iTemp
      Button45.Top = iTemp
      Button46.Top = iTemp
      Button47.Top = iTemp
      ' Both text boxes sit at the same top as the buttons.
      TextBox1.Top = iTemp
      TextBox2.Top = iTemp
      ' The label is placed 6 pixels lower than the rest of the bottom row.
      Label1.Top = iTemp + 6
      ' Each line here sets only its own control, so the order of the bottom-row lines does not
      ' matter; only the final value of iTemp does.
      ComboBox1.Top = iTemp
   End Sub

   ''' <summary>
   ''' Layout for two rows of category buttons: 11 to 20 shown, 21 to 40 hidden. Only the starting
   ''' top differs from the other layouts; the row step and bottom row are computed the same way.
   ''' The form height is then set for two rows.
   ''' </summary>
   Private Sub Layout_20()
      ' Running row top, as in Layout_10.
      Dim iTemp As Integer
      ' Buttons 11 to 20 are shown again because an earlier Layout_10 may have hidden them.
      Button11.Visible = True
      Button12.Visible = True
      Button13.Visible = True
      Button14.Visible = True
      Button15.Visible = True
      Button16.Visible = True
      Button17.Visible = True
      Button18.Visible = True
      Button19.Visible = True
      Button20.Visible = True
      ' Buttons 21 to 40 are hidden again in case Layout_30 or Layout_40 ran before.
      Button21.Visible = False
      Button22.Visible = False
      Button23.Visible = False
      Button24.Visible = False
      Button25.Visible = False
      Button26.Visible = False
      Button27.Visible = False
      Button28.Visible = False
      Button29.Visible = False
      Button30.Visible = False
      Button31.Visible = False
      Button32.Visible = False
      Button33.Visible = False
      Button34.Visible = False
      Button35.Visible = False
      Button36.Visible = False
      Button37.Visible = False
      Button38.Visible = False
      Button39.Visible = False
      Button40.Visible = False
      '----------------------------------------------------------
      PictureBox1.Top = iImage_Top_2Row
      ' The grid starts at iImage_Top_2Row. If that were 130, with height 60 and gap 4, the rows
      ' would start at 130, 194, 258, 322 and 386, and the bottom controls at 450.
      PictureBox6.Top = iImage_Top_2Row
      PictureBox11.Top = iImage_Top_2Row
      PictureBox16.Top = iImage_Top_2Row
      PictureBox21.Top = iImage_Top_2Row
      PictureBox26.Top = iImage_Top_2Row
      PictureBox31.Top = iImage_Top_2Row
      PictureBox36.Top = iImage_Top_2Row
      PictureBox41.Top = iImage_Top_2Row
      PictureBox46.Top = iImage_Top_2Row

      ' Moving the starting top shifts all five rows and the bottom controls by the same amount.
      iTemp = iImage_Top_2Row + iPictureBoxHigh + iButtonsVerGap
      PictureBox2.Top = iTemp
      PictureBox7.Top = iTemp
      PictureBox12.Top = iTemp
      PictureBox17.Top = iTemp
      PictureBox22.Top = iTemp
      PictureBox27.Top = iTemp
      PictureBox32.Top = iTemp
      PictureBox37.Top = iTemp
      PictureBox42.Top = iTemp
      PictureBox47.Top = iTemp

      iTemp = iTemp + iPictureBoxHigh + iButtonsVerGap
      PictureBox3.Top = iTemp
      PictureBox8.Top = iTemp
      PictureBox13.Top = iTemp
      PictureBox18.Top = iTemp
      PictureBox23.Top = iTemp
      PictureBox28.Top = iTemp
      PictureBox33.Top = iTemp
      PictureBox38.Top = iTemp
      PictureBox43.Top = iTemp
      PictureBox48.Top = iTemp

      iTemp = iTemp + iPictureBoxHigh + iButtonsVerGap
      PictureBox4.Top = iTemp
      PictureBox9.Top = iTemp
      PictureBox14.Top = iTemp
      PictureBox19.Top = iTemp
      PictureBox24.Top = iTemp
      PictureBox29.Top = iTemp
      PictureBox34.Top = iTemp
      PictureBox39.Top = iTemp
      PictureBox44.Top = iTemp
      PictureBox49.Top = iTemp

      iTemp = iTemp + iPictureBoxHigh + iButtonsVerGap
      PictureBox5.Top = iTemp
      PictureBox10.Top = iTemp
      PictureBox15.Top = iTemp
      PictureBox20.Top = iTemp
      PictureBox25.Top = iTemp
      PictureBox30.Top = iTemp
      PictureBox35.Top = iTemp
      PictureBox40.Top = iTemp
      PictureBox45.Top = iTemp
      PictureBox50.Top = iTemp

      ' The bottom control row again sits one step below the fifth picture row.
      iTemp = iTemp + iPictureBoxHigh + iButtonsVerGap
      Button41.Top = iTemp
      Button42.Top = iTemp
      Button43.Top = iTemp
      Button44.Top = iTemp
      Button45.Top = iTemp
      Button46.Top = iTemp
      Button47.Top = iTemp
      TextBox1.Top = iTemp
      TextBox2.Top = iTemp
      ' The label keeps the same 6-pixel offset as in every layout.
      Label1.Top = iTemp + 6
      ' ComboBox1 is placed last; the form height is set only after the whole grid has moved.
      ComboBox1.Top = iTemp
      '---------------------------------------------------------------------
      Me.Height = iEzUserLibHeigh_2
   End Sub

   ''' <summary>
   ''' Layout for three rows of category buttons: 11 to 30 shown, 31 to 40 hidden. The grid starts
   ''' at iImage_Top_3Row, and the form takes the three-row height.
   ''' </summary>
   Private Sub Layout_30()
      ' Running row top, as in the other layouts.
      Dim iTemp As Integer
      ' Buttons 11 to 20 are made visible again in case Layout_10 ran last.
      Button11.Visible = True
      Button12.Visible = True
      Button13.Visible = True
      Button14.Visible = True
      Button15.Visible = True
      Button16.Visible = True
      Button17.Visible = True
      Button18.Visible = True
      Button19.Visible = True
      Button20.Visible = True
      ' The third button row, 21 to 30, is shown from this layout up.
      Button21.Visible = True
      Button22.Visible = True
      Button23.Visible = True
      Button24.Visible = True
      Button25.Visible = True
      Button26.Visible = True
      Button27.Visible = True
      Button28.Visible = True
      Button29.Visible = True
      Button30.Visible = True
      ' Only the fourth button row, 31 to 40, stays hidden.
      Button31.Visible = False
      Button32.Visible = False
      Button33.Visible = False
      Button34.Visible = False
      Button35.Visible = False
      Button36.Visible = False
      Button37.Visible = False
      Button38.Visible = False
      Button39.Visible = False
      Button40.Visible = False
      '----------------------------------------------------------
      PictureBox1.Top = iImage_Top_3Row
      ' With iImage_Top_3Row at, say, 160 and the same height and gap, the rows start at 160, 224,
      ' 288, 352 and 416, and the bottom controls at 480.
      PictureBox6.Top = iImage_Top_3Row
      PictureBox11.Top = iImage_Top_3Row
      PictureBox16.Top = iImage_Top_3Row
      PictureBox21.Top = iImage_Top_3Row
      PictureBox26.Top = iImage_Top_3Row
      PictureBox31.Top = iImage_Top_3Row
      PictureBox36.Top = iImage_Top_3Row
      PictureBox41.Top = iImage_Top_3Row
      PictureBox46.Top = iImage_Top_3Row

      ' Second row: iImage_Top_3Row plus one step of height and gap.
      iTemp = iImage_Top_3Row + iPictureBoxHigh + iButtonsVerGap
      PictureBox2.Top = iTemp
      PictureBox7.Top = iTemp
      PictureBox12.Top = iTemp
      PictureBox17.Top = iTemp
      PictureBox22.Top = iTemp
      PictureBox27.Top = iTemp
      PictureBox32.Top = iTemp
      PictureBox37.Top = iTemp
      PictureBox42.Top = iTemp
      PictureBox47.Top = iTemp

      iTemp = iTemp + iPictureBoxHigh + iButtonsVerGap
      PictureBox3.Top = iTemp
      PictureBox8.Top = iTemp
      PictureBox13.Top = iTemp
      PictureBox18.Top = iTemp
      PictureBox23.Top = iTemp
      PictureBox28.Top = iTemp
      PictureBox33.Top = iTemp
      PictureBox38.Top = iTemp
      PictureBox43.Top = iTemp
      PictureBox48.Top = iTemp

      iTemp = iTemp + iPictureBoxHigh + iButtonsVerGap
      PictureBox4.Top = iTemp
      PictureBox9.Top = iTemp
      PictureBox14.Top = iTemp
      PictureBox19.Top = iTemp
      PictureBox24.Top = iTemp
      PictureBox29.Top = iTemp
      PictureBox34.Top = iTemp
      PictureBox39.Top = iTemp
      PictureBox44.Top = iTemp
      PictureBox49.Top = iTemp

      iTemp = iTemp + iPictureBoxHigh + iButtonsVerGap
      PictureBox5.Top = iTemp
      PictureBox10.Top = iTemp
      PictureBox15.Top = iTemp
      PictureBox20.Top = iTemp
      PictureBox25.Top = iTemp
      PictureBox30.Top = iTemp
      PictureBox35.Top = iTemp
      PictureBox40.Top = iTemp
      PictureBox45.Top = iTemp
      PictureBox50.Top = iTemp

      ' Bottom controls one step below the fifth picture row, as in the other layouts.
      iTemp = iTemp + iPictureBoxHigh + iButtonsVerGap
      Button41.Top = iTemp
      Button42.Top = iTemp
      Button43.Top = iTemp
      Button44.Top = iTemp
      Button45.Top = iTemp
      Button46.Top = iTemp
      Button47.Top = iTemp
      TextBox1.Top = iTemp
      TextBox2.Top = iTemp
      ' Same 6-pixel label offset as in the other layouts.
      Label1.Top = iTemp + 6
      ComboBox1.Top = iTemp
      '---------------------------------------------------------------------
      Me.Height = iEzUserLibHeigh_3
   End Sub

   ''' <summary>
   ''' Layout for four rows of category buttons: all of 11 to 40 shown. The grid starts at
   ''' iImage_Top_4Row, and the form takes the four-row height.
   ''' </summary>
   Private Sub Layout_40()
      ' Running row top, as in the other layouts.
      Dim iTemp As Integer
      ' Every button from 11 to 40 is shown, so this layout hides nothing, and any buttons hidden
      ' by an earlier layout all come back.
      Button11.Visible = True
      Button12.Visible = True
      Button13.Visible = True
      Button14.Visible = True
      Button15.Visible = True
      Button16.Visible = True
      Button17.Visible = True
      Button18.Visible = True
      Button19.Visible = True
      Button20.Visible = True
      Button21.Visible = True
      Button22.Visible = True
      Button23.Visible = True
      Button24.Visible = True
      Button25.Visible = True
      Button26.Visible = True
      Button27.Visible = True
      Button28.Visible = True
      Button29.Visible = True
      Button30.Visible = True
      ' The fourth button row, 31 to 40, is visible only in this layout.
      Button31.Visible = True
      Button32.Visible = True
      Button33.Visible = True
      Button34.Visible = True
      Button35.Visible = True
      Button36.Visible = True
      Button37.Visible = True
      Button38.Visible = True
      Button39.Visible = True
      Button40.Visible = True
      '----------------------------------------------------------
      PictureBox1.Top = iImage_Top_4Row
      ' The grid starts at iImage_Top_4Row; the other four rows and the bottom controls follow
      ' from it by the same step.
      PictureBox6.Top = iImage_Top_4Row
      PictureBox11.Top = iImage_Top_4Row
      PictureBox16.Top = iImage_Top_4Row
      PictureBox21.Top = iImage_Top_4Row
      PictureBox26.Top = iImage_Top_4Row
      PictureBox31.Top = iImage_Top_4Row
      PictureBox36.Top = iImage_Top_4Row
      PictureBox41.Top = iImage_Top_4Row
      PictureBox46.Top = iImage_Top_4Row

      ' With iImage_Top_4Row at, say, 190 and the same height and gap, the rows start at 190, 254,
      ' 318, 382 and 446, and the controls at 510.
      iTemp = iImage_Top_4Row + iPictureBoxHigh + iButtonsVerGap
      PictureBox2.Top = iTemp
      PictureBox7.Top = iTemp
      PictureBox12.Top = iTemp
      PictureBox17.Top = iTemp
      PictureBox22.Top = iTemp
      PictureBox27.Top = iTemp
      PictureBox32.Top = iTemp
      PictureBox37.Top = iTemp
      PictureBox42.Top = iTemp
      PictureBox47.Top = iTemp

      iTemp = iTemp + iPictureBoxHigh + iButtonsVerGap
      PictureBox3.Top = iTemp
      PictureBox8.Top = iTemp
      PictureBox13.Top = iTemp
      PictureBox18.Top = iTemp
      PictureBox23.Top = iTemp
      PictureBox28.Top = iTemp
      PictureBox33.Top = iTemp
      PictureBox38.Top = iTemp
      PictureBox43.Top = iTemp
      PictureBox48.Top = iTemp

      iTemp = iTemp + iPictureBoxHigh + iButtonsVerGap
      PictureBox4.Top = iTemp
      PictureBox9.Top = iTemp
      PictureBox14.Top = iTemp
      PictureBox19.Top = iTemp
      PictureBox24.Top = iTemp
      PictureBox29.Top = iTemp
      PictureBox34.Top = iTemp
      PictureBox39.Top = iTemp
      PictureBox44.Top = iTemp
      PictureBox49.Top = iTemp

      iTemp = iTemp + iPictureBoxHigh + iButtonsVerGap
      PictureBox5.Top = iTemp
      PictureBox10.Top = iTemp
      PictureBox15.Top = iTemp
      PictureBox20.Top = iTemp
      PictureBox25.Top = iTemp
      PictureBox30.Top = iTemp
      PictureBox35.Top = iTemp
      PictureBox40.Top = iTemp
      PictureBox45.Top = iTemp
      PictureBox50.Top = iTemp

      ' Bottom control row, one step below the fifth picture row.
      iTemp = iTemp + iPictureBoxHigh + iButtonsVerGap
      Button41.Top = iTemp
      Button42.Top = iTemp
      Button43.Top = iTemp
      Button44.Top = iTemp
      Button45.Top = iTemp
      Button46.Top = iTemp
      Button47.Top = iTemp
      TextBox1.Top = iTemp
      TextBox2.Top = iTemp
      ' Same 6-pixel label offset as in the other layouts.
      Label1.Top = iTemp + 6
      ComboBox1.Top = iTemp
      '---------------------------------------------------------------------
      Me.Height = iEzUserLibHeigh_4
   End Sub

End Class
