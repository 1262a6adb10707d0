' A stand-in for AutoCAD: the part of Autodesk.AutoCAD.ApplicationServices that the plug-in calls.
Namespace Autodesk.AutoCAD.ApplicationServices

    Namespace Core

        Public NotInheritable Class Application
            Public Shared ReadOnly Property DocumentManager As New DocumentCollection
        End Class

    End Namespace

    Public Class DocumentCollection
        Public Property MdiActiveDocument As Document
    End Class

    ''' <summary>
    ''' The one document: its editor, its drawing's lines in the order they were added, and the
    ''' pickfirst and previous selections.
    ''' </summary>
    Public Class Document
        Public ReadOnly Property Editor As Editor
        Friend ReadOnly Property Lines As New List(Of Line)
        Friend Property PickfirstSet As New List(Of ObjectId)
        Friend Property PreviousSet As New List(Of ObjectId)

        Public Sub New()
            Editor = New Editor(Me)
        End Sub
    End Class

End Namespace
