' Stand-in for AutoCAD's .NET API (ApplicationServices, DatabaseServices, Geometry, EditorInput,
' Runtime), so that the plug-in builds and runs here: not AutoCAD. It works on the same drawing as
' the COM stand-in in Interop.vb.
Imports System.IO
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Namespace Autodesk.AutoCAD.Runtime

    <AttributeUsage(AttributeTargets.Method)>
    Public Class CommandMethodAttribute
        Inherits Attribute
        Public ReadOnly Property GlobalName As String

        Public Sub New(GlobalName As String)
            Me.GlobalName = GlobalName
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Assembly, AllowMultiple:=True)>
    Public Class CommandClassAttribute
        Inherits Attribute
        Public ReadOnly Property Type As Type

        Public Sub New(Type As Type)
            Me.Type = Type
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Assembly)>
    Public Class ExtensionApplicationAttribute
        Inherits Attribute
        Public ReadOnly Property Type As Type

        Public Sub New(Type As Type)
            Me.Type = Type
        End Sub
    End Class

    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

End Namespace

Namespace Autodesk.AutoCAD.Geometry

    Public Structure Point3d
        Public ReadOnly X, Y, Z As Double

        Public Sub New(X As Double, Y As Double, Z As Double)
            Me.X = X
            Me.Y = Y
            Me.Z = Z
        End Sub
    End Structure

    Public Structure Scale3d
        Public ReadOnly X, Y, Z As Double

        Public Sub New(X As Double, Y As Double, Z As Double)
            Me.X = X
            Me.Y = Y
            Me.Z = Z
        End Sub
    End Structure

End Namespace

Namespace Autodesk.AutoCAD.EditorInput

    Public Class Editor
        Public Sub WriteMessage(Message As String)
            Console.Write(Message)
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices

    Public Class Application
        Public Shared ReadOnly Property Preferences As New AcadPreferences
    End Class

    Public Class DocumentCollection
        Public ReadOnly Property MdiActiveDocument As Document
            Get
                ' Each call builds a new Document here, while AutoCAD hands back the same object
                ' for the active drawing; both point at the one ActiveDocument.
                Return New Document
            End Get
        End Property
    End Class

    ''' <summary>The active drawing, seen through the .NET API.</summary>
    Public Class Document
        Public ReadOnly Property Editor As New EditorInput.Editor
        Public ReadOnly Property Database As New DatabaseServices.Database(AcadApplication.Instance.ActiveDocument)
    End Class

End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices.Core

    Public Class Application
        Public Shared ReadOnly Property DocumentManager As New DocumentCollection

        Public Shared Function GetSystemVariable(Name As String) As Object
            Return AcadApplication.Instance.ActiveDocument.Variables(Name)
        End Function

        Public Shared Sub SetSystemVariable(Name As String, Value As Object)
            AcadApplication.Instance.ActiveDocument.Variables(Name) = Value
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
    End Enum

    ''' <summary>Points at an object of the drawing: a table, a table record or an entity.</summary>
    Public Structure ObjectId
        Friend Target As Object

        Public Function GetObject(Mode As OpenMode) As Object
            Return Target
        End Function
    End Structure

    Public Class Database
        Implements IDisposable
        Friend ReadOnly Doc As AcadDocument

        Friend Sub New(Doc As AcadDocument)
            Me.Doc = Doc
        End Sub

        ''' <summary>A side database with no document, to read a drawing file into.</summary>
        Public Sub New(BuildDefaultDrawing As Boolean, NoDocument As Boolean)
            ' Both arguments are ignored: the side drawing always starts empty.
            Doc = New AcadDocument
        End Sub

        Public Sub ReadDwgFile(FileName As String, Sharing As FileShare, AllowCPConversion As Boolean, Password As String)
            If Not File.Exists(FileName) Then Throw New FileNotFoundException(FileName)
            Doc.Read(FileName)
        End Sub

        ''' <summary>The block that the source drawing, read by ReadDwgFile, becomes; only its name is kept.</summary>
        Public Function Insert(BlockName As String, DataBase As Database, PreserveSourceDatabase As Boolean) As ObjectId
            Return New ObjectId With {.Target = BlockName}
        End Function

        Public ReadOnly Property BlockTableId As ObjectId
            Get
                Return New ObjectId With {.Target = New BlockTable With {.Doc = Doc}}
            End Get
        End Property

        Public ReadOnly Property LayerTableId As ObjectId
            Get
                Return New ObjectId With {.Target = New LayerTable With {.Doc = Doc}}
            End Get
        End Property

        Public ReadOnly Property TransactionManager As New TransactionManager

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class TransactionManager
        Public Function StartTransaction() As Transaction
            Return New Transaction
        End Function
    End Class

    ''' <summary>Changes take effect at once here; Commit has nothing left to do.</summary>
    Public Class Transaction
        Implements IDisposable

        Public Function GetObject(Id As ObjectId, Mode As OpenMode) As Object
            Return Id.Target
        End Function

        Public Sub AddNewlyCreatedDBObject(Obj As Object, Add As Boolean)
        End Sub

        Public Sub Commit()
        End Sub

        ''' <summary>
        ''' Does nothing, so changes made without Commit stay, unlike AutoCAD, where disposing an
        ''' uncommitted transaction aborts it and undoes them.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class BlockTable
        Friend Doc As AcadDocument

        Default Public ReadOnly Property Item(Key As String) As ObjectId
            Get
                ' Any key other than *Model_Space gives paper space here, unlike AutoCAD, which
                ' throws for a block name not in the table.
                Return New ObjectId With {.Target = New BlockTableRecord With {.Space = If(Key = BlockTableRecord.ModelSpace, Doc.ModelSpace, Doc.PaperSpace)}}
            End Get
        End Property
    End Class

    Public Class BlockTableRecord
        Public Shared ReadOnly ModelSpace As String = "*Model_Space"
        Friend Space As AcadModelSpace

        Public Function AppendEntity(Entity As AcadEntity) As ObjectId
            Return New ObjectId With {.Target = Space.Append(Entity)}
        End Function
    End Class

    Public Class BlockReference
        Inherits AcadBlockReference

        Public Sub New(Position As Geometry.Point3d, BlockTableRecord As ObjectId)
            Kind = "insert"
            Points.Add(New Double() {Position.X, Position.Y, Position.Z})
            Name = CStr(BlockTableRecord.Target)
        End Sub

        Public WriteOnly Property ScaleFactors As Geometry.Scale3d
            Set(value As Geometry.Scale3d)
                ' Only X is kept, unlike AutoCAD, which keeps all three scale factors.
                ScaleFactor = value.X
            End Set
        End Property
    End Class

    Public Class LayerTable
        Implements IEnumerable
        Friend Doc As AcadDocument

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Doc.Layers.ConvertAll(Function(l) New ObjectId With {.Target = l}).GetEnumerator()
        End Function
    End Class

    Public Class LayerTableRecord
        Public Property Name As String
    End Class

End Namespace
