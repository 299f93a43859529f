Imports Autodesk.AutoCAD.Runtime

<Assembly: ExtensionApplication(GetType(ClassLibrary1.EzCommands))>
<Assembly: CommandClass(GetType(ClassLibrary1.EzCommands))>

''' <summary>
''' What AutoCAD calls: Initialize when the plug-in loads, then one method a command.
''' </summary>
Public Class EzCommands
    Implements IExtensionApplication

    ''' <summary>
    ''' AutoCAD calls this once on load, so EzIni_Start has run before any command below can be
    ''' used.
    ''' </summary>
    Public Sub Initialize() Implements IExtensionApplication.Initialize
        EzIni_Start()
    End Sub

    ''' <summary>
    ''' Unloading releases nothing.
    ''' </summary>
    Public Sub Terminate() Implements IExtensionApplication.Terminate
    End Sub

    ''' <summary>
    ''' The user types this name at the AutoCAD prompt; the method only passes control to the
    ''' matching _Main routine.
    ''' </summary>
    <CommandMethod("EZCAL")>
    Public Sub EzCalCommand()
        EzCal_Main()
    End Sub

    <CommandMethod("EZUSERLIB")>
    Public Sub EzUserLibCommand()
        EzUserLib_Main()
    End Sub

    <CommandMethod("EZLANDCOORDTRANS")>
    Public Sub EzLandCoordtransCommand()
        EzLandCoordtrans_Main()
    End Sub
End Class
