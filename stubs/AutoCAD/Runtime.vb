' A stand-in for AutoCAD: the part of Autodesk.AutoCAD.Runtime that the plug-in calls.
Namespace Autodesk.AutoCAD.Runtime

    ''' <summary>
    ''' A class that the host creates at load, calling Initialize then and Terminate at shutdown.
    ''' </summary>
    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    ''' <summary>
    ''' How a command runs; without UsePickSet the host empties the pickfirst set first.
    ''' </summary>
    <Flags>
    Public Enum CommandFlags
        Modal = 0
        UsePickSet = 1
        Session = 2
    End Enum

    ''' <summary>
    ''' Registers a command under its global name and, where given, its local name.
    ''' </summary>
    Public Class CommandMethodAttribute
        Inherits Attribute
        Public ReadOnly Property GlobalName As String
        Public ReadOnly Property LocalName As String
        Public ReadOnly Property Flags As CommandFlags

        Public Sub New(globalName As String, Optional flags As CommandFlags = CommandFlags.Modal)
            Me.New(Nothing, globalName, Nothing, flags)
        End Sub

        Public Sub New(groupName As String, globalName As String, localName As String, flags As CommandFlags)
            Me.GlobalName = globalName
            Me.LocalName = localName
            Me.Flags = flags
        End Sub
    End Class

    ''' <summary>
    ''' Registers a LISP function under its global and local names.
    ''' </summary>
    Public Class LispFunctionAttribute
        Inherits Attribute
        Public ReadOnly Property GlobalName As String
        Public ReadOnly Property LocalName As String

        Public Sub New(globalName As String, localName As String)
            Me.GlobalName = globalName
            Me.LocalName = localName
        End Sub
    End Class

End Namespace
