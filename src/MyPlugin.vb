' Implements AutoCAD's extension-application interface, whose Initialize runs when the assembly
' loads and Terminate when it unloads.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices

Public Class MyPlugin
    Implements IExtensionApplication

    Public Sub Initialize() Implements IExtensionApplication.Initialize

    End Sub

    Public Sub Terminate() Implements IExtensionApplication.Terminate

    End Sub
End Class
