' A stand-in for AutoCAD: the part of Autodesk.AutoCAD.EditorInput that the plug-in calls.
Namespace Autodesk.AutoCAD.EditorInput

    ' OK comes first, so a new result is OK until its status is set.
    Public Enum PromptStatus
        OK
        Cancel
        None
        [Error]
    End Enum

    Public Class PromptOptions
        Public Property Message As String

        Public Sub New(message As String)
            Me.Message = message
        End Sub
    End Class

    Public Class PromptKeywordOptions
        Inherits PromptOptions
        Public ReadOnly Property Keywords As New List(Of String)
        Public Property AllowNone As Boolean
        Public Property AppendKeywordsToMessage As Boolean

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptPointOptions
        Inherits PromptOptions

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptDistanceOptions
        Inherits PromptOptions
        Public Property BasePoint As Point3d
        ' Only kept: the distance is always measured from BasePoint.
        Public Property UseBasePoint As Boolean

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptEntityOptions
        Inherits PromptOptions
        ' Only kept: the stand-in has no layers.
        Public Property AllowObjectOnLockedLayer As Boolean

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>
    ''' How a prompt ended, and the keyword given.
    ''' </summary>
    Public Class PromptResult
        Public Property Status As PromptStatus
        Public Property StringResult As String
    End Class

    Public Class PromptPointResult
        Inherits PromptResult
        Public Property Value As Point3d
    End Class

    Public Class PromptDoubleResult
        Inherits PromptResult
        Public Property Value As Double
    End Class

    Public Class PromptEntityResult
        Inherits PromptResult
        Public Property ObjectId As ObjectId
    End Class

    Public Class PromptSelectionResult
        Inherits PromptResult
        Public Property Value As SelectionSet
    End Class

    Public Class SelectedObject
        Public Property ObjectId As ObjectId
    End Class

    ''' <summary>
    ''' The entities of a selection; Dispose empties it.
    ''' </summary>
    Public Class SelectionSet
        Implements IDisposable
        Friend ReadOnly Ids As List(Of ObjectId)

        Friend Sub New(ids As IEnumerable(Of ObjectId))
            Me.Ids = ids.ToList()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Ids.Count
            End Get
        End Property

        Public ReadOnly Property Item(index As Integer) As SelectedObject
            Get
                Return New SelectedObject With {.ObjectId = Ids(index)}
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            Ids.Clear()
        End Sub
    End Class

    ''' <summary>
    ''' Reads answers a line at a time from Console.In and writes to Console.Out; a line *Cancel*,
    ''' or the end of input, stands for Escape.
    ''' </summary>
    Public Class Editor
        Private ReadOnly activeDocument As Document

        Friend Sub New(activeDocument As Document)
            Me.activeDocument = activeDocument
        End Sub

        Public Sub WriteMessage(message As String)
            Console.Out.Write(message)
        End Sub

        ' Writes the prompt and reads the answer, trimmed; Nothing stands for Escape.
        Private Function Ask(prompt As String) As String
            Console.Out.Write(prompt)
            Dim answer = Console.In.ReadLine()?.Trim()
            Return If(answer = "*Cancel*", Nothing, answer)
        End Function

        ' Asks until x,y or x,y,z is typed: OK and the point, None for an empty line where
        ' allowNone is set, Cancel for Escape.
        Friend Function AskPoint(prompt As String, allowNone As Boolean) As PromptPointResult
            Do
                Dim answer = Ask(prompt)
                If answer Is Nothing Then Return New PromptPointResult With {.Status = PromptStatus.Cancel}
                If answer = "" AndAlso allowNone Then Return New PromptPointResult With {.Status = PromptStatus.None}
                Dim values = answer.Split(","c)
                If values.Length >= 2 AndAlso values.Length <= 3 AndAlso values.All(Function(value) IsNumeric(value)) Then
                    Return New PromptPointResult With {.Value = New Point3d(Val(values(0)), Val(values(1)), If(values.Length = 3, Val(values(2)), 0))}
                End If
                Console.Out.WriteLine("Invalid point.")
            Loop
        End Function

        ' The newest line that crosses the pick box, 0.1 units each way around the point, or Nothing.
        Private Function LineAt(point As Point3d) As Line
            Dim corner1 As New Point3d(point.X - 0.1, point.Y - 0.1, 0), corner2 As New Point3d(point.X + 0.1, point.Y + 0.1, 0)
            Return activeDocument.Lines.LastOrDefault(Function(entity) entity.CrossesWindow(corner1, corner2))
        End Function

        ' OK with a set of the entities, which becomes the previous set; Error when there are none.
        Private Function Selected(ids As IEnumerable(Of ObjectId)) As PromptSelectionResult
            Dim selection As New SelectionSet(ids)
            If selection.Count = 0 Then Return New PromptSelectionResult With {.Status = PromptStatus.Error}
            activeDocument.PreviousSet = selection.Ids.ToList()
            Return New PromptSelectionResult With {.Value = selection}
        End Function

        Public Function GetKeywords(options As PromptKeywordOptions) As PromptResult
            Dim prompt = options.Message
            If options.AppendKeywordsToMessage Then prompt = prompt.TrimEnd() & " [" & String.Join("/", options.Keywords) & "]: "
            Do
                Dim answer = Ask(prompt)
                If answer Is Nothing Then Return New PromptResult With {.Status = PromptStatus.Cancel}
                If answer = "" AndAlso options.AllowNone Then Return New PromptResult With {.Status = PromptStatus.None}
                Dim keyword = options.Keywords.Find(Function(word) word.Equals(answer, StringComparison.OrdinalIgnoreCase))
                If keyword IsNot Nothing Then Return New PromptResult With {.StringResult = keyword}
                If answer <> "" Then Console.Out.WriteLine("Invalid option keyword.")
            Loop
        End Function

        Public Function GetPoint(options As PromptPointOptions) As PromptPointResult
            Return AskPoint(options.Message, False)
        End Function

        Public Function GetDistance(options As PromptDistanceOptions) As PromptDoubleResult
            Dim point = AskPoint(options.Message, False)
            Return New PromptDoubleResult With {.Status = point.Status, .Value = options.BasePoint.DistanceTo(point.Value)}
        End Function

        ' OK and the id of the line under the typed point; Error where there is none.
        Public Function GetEntity(options As PromptEntityOptions) As PromptEntityResult
            Dim point = AskPoint(options.Message, False)
            If point.Status <> PromptStatus.OK Then Return New PromptEntityResult With {.Status = point.Status}
            Dim picked = LineAt(point.Value)
            If picked Is Nothing Then Return New PromptEntityResult With {.Status = PromptStatus.Error}
            Return New PromptEntityResult With {.ObjectId = picked.ObjectId}
        End Function

        ' The pickfirst set where there is one; else each point typed adds the line under it,
        ' until an empty line.
        Public Function GetSelection() As PromptSelectionResult
            If activeDocument.PickfirstSet.Count > 0 Then Return Selected(activeDocument.PickfirstSet)
            Dim picked As New List(Of ObjectId)
            Do
                Dim point = AskPoint("Select objects: ", True)
                If point.Status = PromptStatus.Cancel Then Return New PromptSelectionResult With {.Status = PromptStatus.Cancel}
                If point.Status = PromptStatus.None Then Return Selected(picked)
                Dim hit = LineAt(point.Value)
                If hit IsNot Nothing AndAlso Not picked.Contains(hit.ObjectId) Then picked.Add(hit.ObjectId)
            Loop
        End Function

        Public Function SelectImplied() As PromptSelectionResult
            Return Selected(activeDocument.PickfirstSet)
        End Function

        Public Sub SetImpliedSelection(selection As SelectionSet)
            activeDocument.PickfirstSet = selection.Ids.ToList()
        End Sub

        Public Function SelectCrossingWindow(corner1 As Point3d, corner2 As Point3d) As PromptSelectionResult
            Return Selected(From entity In activeDocument.Lines Where entity.CrossesWindow(corner1, corner2) Select entity.ObjectId)
        End Function

        Public Function SelectLast() As PromptSelectionResult
            Return Selected(activeDocument.Lines.Skip(activeDocument.Lines.Count - 1).Select(Function(entity) entity.ObjectId))
        End Function

        Public Function SelectPrevious() As PromptSelectionResult
            Return Selected(activeDocument.PreviousSet)
        End Function
    End Class

End Namespace
