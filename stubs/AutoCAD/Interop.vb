' Stand-in for AutoCAD's COM automation API (Autodesk.AutoCAD.Interop and .Interop.Common), so
' that the plug-in builds and runs here: not AutoCAD. One drawing lives in memory as a list of
' entities and is kept in a plain text file (see AcadEntity); the command line is standard input
' and output. Nothing is drawn on screen.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Autodesk.AutoCAD.Interop

    Public Class AcadApplication
        ''' <summary>The running stand-in, which GetObject hands out.</summary>
        Public Shared ReadOnly Instance As New AcadApplication
        Public Property ActiveDocument As Common.AcadDocument

        ''' <summary>Does nothing: there is no screen.</summary>
        Public Sub ZoomExtents()
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Interop.Common

    Public Enum AcUnits
        acDecimal = 2
    End Enum

    Public Enum ACAD_COLOR
        acByLayer = 256
    End Enum

    Public Enum AcCoordinateSystem
        acWorld = 0
        acUCS = 1
    End Enum

    Public Enum AcRegenType
        acActiveViewport = 0
    End Enum

    Public Enum AcSelect
        acSelectionSetAll = 5
    End Enum

    ''' <summary>
    ''' Visual Basic's GetObject finds no running program under Mono (there is no COM). The files
    ''' that attach to AutoCAD import this namespace, so their calls bind here.
    ''' </summary>
    Public Module AcadGetObject
        Public Function GetObject(Optional PathName As String = Nothing, Optional [Class] As String = Nothing) As Object
            Return Interop.AcadApplication.Instance
        End Function
    End Module

    Public Class AcadPreferences
        Public ReadOnly Property Files As New AcadPreferencesFiles
    End Class

    Public Class AcadPreferencesFiles
        ''' <summary>AutoCAD adds the folders of the ACAD environment variable to its support path.</summary>
        Public ReadOnly Property SupportPath As String
            Get
                Return Environment.GetEnvironmentVariable("ACAD")
            End Get
        End Property
    End Class

    Public Class AcadLineType
        Public Property Name As String
    End Class

    ''' <summary>
    ''' One drawing: its entities in drawing order (the host numbers them from 1), layers, line types
    ''' and system variables. The file holds one item a line:
    '''   set NAME VALUE | layer NAME | linetype NAME
    '''   text X,Y,Z HEIGHT LAYER STRING       (mtext likewise)
    '''   dimrotated MEASUREMENT LAYER [OVERRIDE]   (dimaligned likewise)
    '''   line X,Y,Z X,Y,Z LAYER LINETYPE COLOR
    '''   insert NAME X,Y,Z SCALE ROTATION LAYER
    ''' An entity line that starts with "paper " lies in paper space. A line break inside a string is
    ''' written \P, blank lines and lines starting with # are skipped.
    ''' </summary>
    Public Class AcadDocument
        Public ReadOnly Entities As New List(Of AcadEntity)
        Public ReadOnly Property Layers As New List(Of DatabaseServices.LayerTableRecord) From {New DatabaseServices.LayerTableRecord With {.Name = "0"}}
        Public ReadOnly Property Linetypes As New List(Of AcadLineType) From {
            New AcadLineType With {.Name = "ByLayer"}, New AcadLineType With {.Name = "ByBlock"}, New AcadLineType With {.Name = "Continuous"}}
        Public ReadOnly Property SelectionSets As New AcadSelectionSets
        Public ReadOnly Property Utility As New AcadUtility
        Public ReadOnly Property ModelSpace As AcadModelSpace
        Public ReadOnly Property PaperSpace As AcadPaperSpace
        Public ReadOnly Variables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
            {"USERI2", CShort(0)}, {"TEXTSIZE", 2.5}, {"TILEMODE", CShort(1)}, {"CVPORT", CShort(2)},
            {"OSMODE", CShort(4133)}, {"LASTPOINT", New Double() {0, 0, 0}}, {"USERS5", ""}, {"CLAYER", "0"}}
        Public Property FullName As String

        ''' <summary>A drawing read from FileName, or an empty one when it is Nothing or missing.</summary>
        Public Sub New(Optional FileName As String = Nothing)
            ModelSpace = New AcadModelSpace(Me, False)
            PaperSpace = New AcadPaperSpace(Me)
            FullName = FileName
            If FileName IsNot Nothing AndAlso File.Exists(FileName) Then Read(FileName)
        End Sub

        Public ReadOnly Property Application As Interop.AcadApplication
            Get
                Return Interop.AcadApplication.Instance
            End Get
        End Property

        Public ReadOnly Property ActiveLayer As DatabaseServices.LayerTableRecord
            Get
                Return Layers.Find(Function(l) String.Equals(l.Name, CStr(Variables("CLAYER")), StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Public Sub SetVariable(Name As String, Value As Object)
            Variables(Name) = Value
        End Sub

        ''' <summary>
        ''' "(ezcal_dllnewtext)" is the larger program's AutoLISP routine, not part of this plug-in; it
        ''' is replaced here by what it does: one text holding USERS5 at LASTPOINT, TEXTSIZE high.
        ''' Any other command is only echoed.
        ''' </summary>
        Public Sub SendCommand(Command As String)
            If Command.Trim() = "(ezcal_dllnewtext)" Then
                ModelSpace.AddText(Variables("USERS5"), Variables("LASTPOINT"), Variables("TEXTSIZE"))
            Else
                Console.WriteLine(Command)
            End If
        End Sub

        ''' <summary>Does nothing: there is no screen.</summary>
        Public Sub Regen(WhichViewports As AcRegenType)
        End Sub

        ''' <summary>
        ''' There is no renderer: the picture is a blank, transparent placeholder, written as PNG, which
        ''' GDI+ reads whatever the extension.
        ''' </summary>
        Public Sub Export(FileName As String, Extension As String, SelectionSet As AcadSelectionSet)
            Using picture As New System.Drawing.Bitmap(90, 66)
                picture.Save(FileName & "." & Extension, System.Drawing.Imaging.ImageFormat.Png)
            End Using
        End Sub

        Public Sub Wblock(FileName As String, SelectionSet As AcadSelectionSet)
            File.WriteAllLines(FileName, SelectionSet.Entities.ConvertAll(Function(e) e.ToString()))
        End Sub

        Public Sub Save()
            Dim lines As New List(Of String)
            For Each v In Variables
                lines.Add("set " & v.Key & " " & AcadEntity.Format(v.Value))
            Next
            lines.AddRange(Layers.ConvertAll(Function(l) "layer " & l.Name))
            lines.AddRange(Linetypes.ConvertAll(Function(l) "linetype " & l.Name))
            lines.AddRange(Entities.ConvertAll(Function(e) e.ToString()))
            File.WriteAllLines(FullName, lines)
        End Sub

        Friend Sub Read(FileName As String)
            For Each line In File.ReadAllLines(FileName)
                Dim f = line.Trim().Split(New Char() {" "c}, 3)
                If f(0) = "" OrElse f(0).StartsWith("#") Then Continue For
                Dim rest = If(f.Length > 1, line.Trim().Substring(f(0).Length + 1), "")
                Select Case f(0).ToLower()
                    Case "set"
                        Dim value = If(f.Length > 2, f(2), "")
                        Dim old As Object = Nothing
                        If Not Variables.TryGetValue(f(1), old) Then old = ""
                        Select Case True
                            Case TypeOf old Is Double() : Variables(f(1)) = AcadEntity.Point(value)
                            Case TypeOf old Is String : Variables(f(1)) = value.Replace("\P", vbCrLf)
                            Case Else : Variables(f(1)) = Convert.ChangeType(Double.Parse(value, CultureInfo.InvariantCulture), old.GetType())
                        End Select
                    Case "layer"
                        If Not Layers.Exists(Function(l) l.Name = rest) Then Layers.Add(New DatabaseServices.LayerTableRecord With {.Name = rest})
                    Case "linetype"
                        If Not Linetypes.Exists(Function(l) l.Name = rest) Then Linetypes.Add(New AcadLineType With {.Name = rest})
                    Case "paper"
                        Entities.Add(AcadEntity.Parse(rest, Me, True))
                    Case Else
                        Entities.Add(AcadEntity.Parse(line.Trim(), Me, False))
                End Select
            Next
        End Sub
    End Class

    ''' <summary>
    ''' An entity of any kind; ObjectName tells which. Points holds the insertion point (or a line's
    ''' two ends); a dimension has none.
    ''' </summary>
    Public Class AcadEntity
        Private Shared ReadOnly Kinds As New Dictionary(Of String, String) From {
            {"text", "AcDbText"}, {"mtext", "AcDbMText"}, {"dimrotated", "AcDbRotatedDimension"},
            {"dimaligned", "AcDbAlignedDimension"}, {"line", "AcDbLine"}, {"insert", "AcDbBlockReference"}}
        Friend Doc As AcadDocument
        Friend Kind As String
        Friend InPaperSpace As Boolean
        Public Points As New List(Of Double())
        Public Property Layer As String = "0"
        Public Property Linetype As String = "ByLayer"
        Public Property color As Integer = ACAD_COLOR.acByLayer
        Public Property TextString As String = ""
        Public Property TextOverride As String = ""
        Public Property Measurement As Double
        Public Property Height As Double
        Public Property Name As String = ""
        Public Property ScaleFactor As Double = 1
        Public Property Rotation As Double

        Public ReadOnly Property ObjectName As String
            Get
                Return Kinds(Kind)
            End Get
        End Property

        Public Sub Move(FromPoint As Object, ToPoint As Object)
            For Each p In Points
                For i = 0 To 2
                    p(i) += ToPoint(i) - FromPoint(i)
                Next
            Next
        End Sub

        Public Sub Delete()
            Doc.Entities.Remove(Me)
        End Sub

        ''' <summary>Does nothing: there is no screen.</summary>
        Public Sub Update()
        End Sub

        Public Overrides Function ToString() As String
            Dim s As String
            Select Case Kind
                Case "text", "mtext" : s = Format(Points(0)) & " " & Format(Height) & " " & Layer & " " & Format(TextString)
                Case "line" : s = Format(Points(0)) & " " & Format(Points(1)) & " " & Layer & " " & Linetype & " " & color
                Case "insert" : s = Name & " " & Format(Points(0)) & " " & Format(ScaleFactor) & " " & Format(Rotation) & " " & Layer
                Case Else : s = Format(Measurement) & " " & Layer & " " & Format(TextOverride)
            End Select
            Return (If(InPaperSpace, "paper ", "") & Kind & " " & s).TrimEnd()
        End Function

        Friend Shared Function Format(Value As Object) As String
            If TypeOf Value Is Double() Then Return String.Join(",", Array.ConvertAll(CType(Value, Double()), Function(d) Format(d)))
            If TypeOf Value Is String Then Return CStr(Value).Replace(vbCrLf, "\P").Replace(vbCr, "\P").Replace(vbLf, "\P")
            Return Convert.ToString(Value, CultureInfo.InvariantCulture)
        End Function

        Friend Shared Function Point(Text As String) As Double()
            Dim p = Array.ConvertAll(Text.Split(","c), Function(s) Double.Parse(s, CultureInfo.InvariantCulture))
            Return New Double() {p(0), p(1), If(p.Length > 2, p(2), 0)}
        End Function

        Friend Shared Function Parse(Line As String, Doc As AcadDocument, InPaperSpace As Boolean) As AcadEntity
            Dim kind = Line.Split(" "c)(0).ToLower()
            Dim f = Line.Split(New Char() {" "c}, If(kind = "text" OrElse kind = "mtext", 5, If(kind.StartsWith("dim"), 4, 7)))
            Dim e As New AcadEntity With {.Doc = Doc, .Kind = kind, .InPaperSpace = InPaperSpace}
            Select Case kind
                Case "text", "mtext"
                    e.Points.Add(Point(f(1)))
                    e.Height = Val(f(2))
                    e.Layer = f(3)
                    e.TextString = If(f.Length > 4, f(4), "").Replace("\P", vbCrLf)
                Case "line"
                    e.Points.Add(Point(f(1)))
                    e.Points.Add(Point(f(2)))
                    e.Layer = f(3)
                    e.Linetype = f(4)
                    e.color = CInt(f(5))
                Case "insert"
                    e.Name = f(1)
                    e.Points.Add(Point(f(2)))
                    e.ScaleFactor = Val(f(3))
                    e.Rotation = Val(f(4))
                    e.Layer = f(5)
                Case "dimrotated", "dimaligned"
                    e.Measurement = Val(f(1))
                    e.Layer = f(2)
                    e.TextOverride = If(f.Length > 3, f(3), "")
                Case Else
                    Throw New InvalidDataException("Unknown drawing line: " & Line)
            End Select
            Return e
        End Function
    End Class

    Public Class AcadLine
        Inherits AcadEntity
    End Class

    Public Class AcadText
        Inherits AcadEntity
    End Class

    Public Class AcadBlockReference
        Inherits AcadEntity
    End Class

    Public Class AcadModelSpace
        Private ReadOnly Doc As AcadDocument
        Private ReadOnly Paper As Boolean

        Friend Sub New(Doc As AcadDocument, Paper As Boolean)
            Me.Doc = Doc
            Me.Paper = Paper
        End Sub

        Friend Function Append(Entity As AcadEntity) As AcadEntity
            Entity.Doc = Doc
            Entity.InPaperSpace = Paper
            Doc.Entities.Add(Entity)
            Return Entity
        End Function

        Private Function Add(Of T As {AcadEntity, New})(Kind As String, ParamArray Points As Object()) As T
            Dim e As New T With {.Kind = Kind, .Layer = CStr(Doc.Variables("CLAYER"))}
            For Each p In Points
                e.Points.Add(New Double() {p(0), p(1), p(2)})
            Next
            Return Append(e)
        End Function

        Public Function AddLine(StartPoint As Object, EndPoint As Object) As AcadLine
            Return Add(Of AcadLine)("line", StartPoint, EndPoint)
        End Function

        Public Function AddText(TextString As String, InsertionPoint As Object, Height As Double) As AcadText
            Dim e = Add(Of AcadText)("text", InsertionPoint)
            e.TextString = TextString
            e.Height = Height
            Return e
        End Function

        ''' <summary>Reads the drawing file Name and inserts it as a block named after the file.</summary>
        Public Function InsertBlock(InsertionPoint As Object, Name As String, Xscale As Double, Yscale As Double, Zscale As Double, Rotation As Double, Optional Password As Object = Nothing) As AcadBlockReference
            If Not File.Exists(Name) Then Throw New FileNotFoundException(Name)
            ' Read as AutoCAD reads it, so that a file that is no drawing fails here.
            Dim definition As New AcadDocument(Name)
            Dim e = Add(Of AcadBlockReference)("insert", InsertionPoint)
            e.Name = Path.GetFileNameWithoutExtension(Name)
            e.ScaleFactor = Xscale
            e.Rotation = Rotation
            Return e
        End Function
    End Class

    Public Class AcadPaperSpace
        Inherits AcadModelSpace

        Friend Sub New(Doc As AcadDocument)
            MyBase.New(Doc, True)
        End Sub
    End Class

    Public Class AcadSelectionSets
        Private ReadOnly Sets As New List(Of AcadSelectionSet)

        Public ReadOnly Property Count As Integer
            Get
                Return Sets.Count
            End Get
        End Property

        Public Function Item(Index As Object) As AcadSelectionSet
            Return Sets(CInt(Index))
        End Function

        ''' <summary>Fails on a name already in use, as AutoCAD does.</summary>
        Public Function Add(Name As String) As AcadSelectionSet
            If Sets.Exists(Function(x) x.Name = Name) Then Throw New COMException("Duplicate record name", -2145386405)
            Dim s As New AcadSelectionSet With {.Name = Name, .Owner = Me}
            Sets.Add(s)
            Return s
        End Function

        Friend Sub Remove(s As AcadSelectionSet)
            Sets.Remove(s)
        End Sub
    End Class

    Public Class AcadSelectionSet
        Implements IEnumerable
        Friend Owner As AcadSelectionSets
        Friend ReadOnly Entities As New List(Of AcadEntity)
        Public Property Name As String

        Public ReadOnly Property Count As Integer
            Get
                Return Entities.Count
            End Get
        End Property

        Public Sub Clear()
            Entities.Clear()
        End Sub

        Public Sub Delete()
            Owner.Remove(Me)
        End Sub

        ''' <summary>
        ''' Reads the numbers of the entities picked, as the host lists them (from 1), separated by
        ''' spaces or commas, in the order picked. An empty line or the end of input picks nothing.
        ''' </summary>
        Public Sub SelectOnScreen()
            Dim all = AcadUtility.Doc.Entities
            Console.Write(vbLf & "Select objects: ")
            For Each n In If(Console.In.ReadLine(), "").Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                Dim i As Integer
                If Integer.TryParse(n, i) AndAlso i >= 1 AndAlso i <= all.Count AndAlso Not Entities.Contains(all(i - 1)) Then Entities.Add(all(i - 1))
            Next
        End Sub

        Public Sub [Select](Mode As AcSelect)
            Entities.Clear()
            Entities.AddRange(AcadUtility.Doc.Entities)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Entities.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class AcadUtility
        Private Input As String = ""

        Friend Shared ReadOnly Property Doc As AcadDocument
            Get
                Return Interop.AcadApplication.Instance.ActiveDocument
            End Get
        End Property

        ''' <summary>
        ''' Prints the prompt and reads "x,y[,z]". Enter raises -2145320928 (AutoCAD's "user input is
        ''' a keyword") with GetInput empty, other text raises it with GetInput holding the text, and
        ''' the end of input or ESC raises -2147352567, a cancel.
        ''' </summary>
        Public Function GetPoint(Optional Point As Object = Nothing, Optional Prompt As String = "") As Object
            Console.Write(Prompt.Replace("\n", vbLf))
            Dim line = Console.In.ReadLine()
            If line Is Nothing OrElse line.Trim().ToUpper() = "ESC" Then Throw New COMException("Cancel", -2147352567)
            Input = line.Trim()
            Try
                Return AcadEntity.Point(Input)
            Catch ex As FormatException
                Throw New COMException("User input is a keyword", -2145320928)
            End Try
        End Function

        Public Function GetCorner(Point As Object, Optional Prompt As String = "") As Object
            Return GetPoint(Point, Prompt)
        End Function

        Public Function GetInput() As String
            Return Input
        End Function

        Public Sub InitializeUserInput(Bits As Integer, Optional KeyWordList As String = "")
        End Sub

        ''' <summary>The user coordinate system is always the world one here.</summary>
        Public Function TranslateCoordinates(Point As Object, FromCoordSystem As AcCoordinateSystem, ToCoordSystem As AcCoordinateSystem, Displacement As Integer) As Object
            Return Point
        End Function

        Public Function RealToString(Value As Double, Unit As AcUnits, Precision As Integer) As String
            Return Value.ToString("F" & Precision, CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace
