' The host of the AutoCAD stand-in (acad.exe), not AutoCAD: it opens a drawing, loads a plug-in as
' NETLOAD does and runs the commands typed on standard input, as AutoCAD's command line does.
'   mono acad.exe DRAWING PLUGIN.dll
Imports System.Reflection
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Runtime

Public Module Host
    Private ReadOnly Commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)

    <STAThread>
    Public Sub Main(Args As String())
        Open(Args(0))
        NetLoad(Args(1))
        Do
            Console.Write(vbLf & "Command: ")
            Dim line = Console.In.ReadLine()
            If line Is Nothing OrElse line.Trim().ToUpper() = "QUIT" Then Exit Do
            If line.Trim() <> "" Then RunCommand(line.Trim())
        Loop
        Dim doc = AcadApplication.Instance.ActiveDocument
        doc.Save()
        Console.WriteLine()
        For i = 0 To doc.Entities.Count - 1
            Console.WriteLine((i + 1) & " " & doc.Entities(i).ToString())
        Next
    End Sub

    ''' <summary>Makes the drawing file (or a new drawing, where there is none) the active one.</summary>
    Public Function Open(FileName As String) As AcadDocument
        AcadApplication.Instance.ActiveDocument = New AcadDocument(FileName)
        Return AcadApplication.Instance.ActiveDocument
    End Function

    ''' <summary>Calls Initialize of the plug-in's ExtensionApplication, then takes its CommandMethods.</summary>
    Public Sub NetLoad(FileName As String)
        Dim plugin = Assembly.LoadFrom(FileName)
        For Each a As ExtensionApplicationAttribute In plugin.GetCustomAttributes(GetType(ExtensionApplicationAttribute), False)
            CType(Activator.CreateInstance(a.Type), IExtensionApplication).Initialize()
        Next
        For Each a As CommandClassAttribute In plugin.GetCustomAttributes(GetType(CommandClassAttribute), False)
            For Each m In a.Type.GetMethods()
                For Each c As CommandMethodAttribute In m.GetCustomAttributes(GetType(CommandMethodAttribute), False)
                    Commands(c.GlobalName) = m
                Next
            Next
        Next
    End Sub

    ''' <summary>Runs a command; what it lets out is printed, and the command line goes on.</summary>
    Public Sub RunCommand(Name As String)
        If Not Commands.ContainsKey(Name) Then
            Console.WriteLine("Unknown command """ & Name & """.")
            Return
        End If
        Dim m = Commands(Name)
        Try
            m.Invoke(If(m.IsStatic, Nothing, Activator.CreateInstance(m.DeclaringType)), Nothing)
        Catch ex As TargetInvocationException
            Console.WriteLine(ex.InnerException.ToString())
        End Try
    End Sub
End Module
