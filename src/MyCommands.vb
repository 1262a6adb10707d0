Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

''' <summary>
''' Holds the command and LISP entry points; each CommandMethod attribute registers a command under
''' its global and local names.
''' </summary>
Public Class MyCommands
 

    ''' <summary>
    ''' Modal means the command runs only when no other command is active.
    ''' </summary>
    <CommandMethod("MyGroup", "MyCommand", _
    "MyCommandLocal", CommandFlags.Modal)> _
    Public Sub MyCommand()
    End Sub

    ''' <summary>
    ''' UsePickSet keeps the objects selected before the command from being cleared at its start.
    ''' </summary>
    <CommandMethod("MyGroup", "MyPickFirst", _
    "MyPickFirstLocal", CommandFlags.UsePickSet)> _
    Public Sub MyPickFirst()
        ' Get the current document
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument

        ' Request objects to be selected in the drawing area
        Dim acSSPrompt As PromptSelectionResult
        ' Because of UsePickSet, GetSelection takes an existing pre-selection instead of
        ' prompting.
        acSSPrompt = acDoc.Editor.GetSelection()

        ' If the prompt status is OK, objects were selected
        If acSSPrompt.Status = PromptStatus.OK Then
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Session runs the command in the application context rather than inside one document.
    ''' </summary>
    <CommandMethod("MyGroup", "MySessionCmd", _
    "MySessionCmdLocal", CommandFlags.Session)> _
    Public Sub MySessionCmd()
    End Sub

    ''' <summary>
    ''' Returns 1 to LISP whatever arguments arrive in args.
    ''' </summary>
    <LispFunction("MyLispFunction", _
    "MyLispFunctionLocal")> _
    Public Function MyLispFunction(ByVal args As ResultBuffer) As Object
        Return 1
    End Function

    ' the following commands are for demostation of 
    ' the user input functions
    '

    ' A simple example of how to use the keyword option
    ' for user input
    <CommandMethod("demoKeywords")> _
    Public Sub keywordDemo()

        ' get current editor
        Dim ed As Editor = _
          Application.DocumentManager.MdiActiveDocument.Editor

        ' create a promptOption with no default string
        Dim pko As New PromptKeywordOptions("")
        ' set the message to be displayed to user
        pko.Message = vbLf & "Enter your color choice: "

        ' add each keyword to the list
        pko.Keywords.Add("Red")
        pko.Keywords.Add("Green")
        pko.Keywords.Add("Blue")

        ' make it required user input to pick a keyword
        pko.AllowNone = False
        ' appends the list of keywords to the message that you setup
        ' above
        pko.AppendKeywordsToMessage = True

        ' execute and get the keyword option
        Dim pr As PromptResult
        ' With AllowNone False, pressing Enter alone does not end the prompt; Escape gives a
        ' non-OK status and the else branch.
        pr = ed.GetKeywords(pko)

        ' check is user did not cancel
        If pr.Status = PromptStatus.OK Then
            ' StringResult holds one of the three keyword names added above.
            ed.WriteMessage("Your color = " + pr.StringResult)
        Else
            ed.WriteMessage("Problem getting the color")
        End If

    End Sub

    ' A simple example of how to use Distance Option 
    ' to get a distance value from the user.
    <CommandMethod("demoDistance")> _
    Public Sub distanceDemo()
        ' get current editor
        Dim ed As Editor = _
          Application.DocumentManager.MdiActiveDocument.Editor

        ' PromptPointOptions object for user to select point on screen
        Dim ppo As New PromptPointOptions(vbCrLf + "Pick a point:")
        ' PromptDistanceOptions object to get distance for specific length
        Dim pdo As PromptDistanceOptions

        ' get the first point to use as base point for the distance
        Dim pr As PromptPointResult
        pr = ed.GetPoint(ppo)
        If pr.Status = PromptStatus.OK Then
            ' hold the value of first point
            Dim firstPoint As Point3d = pr.Value
            ed.WriteMessage(vbCrLf + "X,Y,Z of first point = " _
                         + firstPoint.ToString)
            ' get the second points distanec from the first 
            pdo = _
          New PromptDistanceOptions(vbCrLf + "Pick second point:")
            ' With a base point set and used, GetDistance measures from firstPoint, so the user
            ' picks only the second point.
            pdo.BasePoint = firstPoint
            pdo.UseBasePoint = True
            Dim distanceResult As PromptDoubleResult
            ' For example, picking 0,0,0 and then 3,4,0 gives 5.
            distanceResult = ed.GetDistance(pdo)
            If (distanceResult.Status = PromptStatus.OK) Then
                ed.WriteMessage(vbCrLf + "Distance between points = " _
                           + distanceResult.Value.ToString)
            Else
                ed.WriteMessage(vbCrLf + _
                    "Problem getting second point for distance ")
            End If
        Else
            ed.WriteMessage("Problem getting first point ")
        End If

    End Sub

    ' a simple example of getting an Entity from 
    ' the user
    <CommandMethod("demoGetEntity")> _
    Public Sub getEntityDemo()
        ' get current editor
        Dim ed As Editor = _
         Application.DocumentManager.MdiActiveDocument.Editor

        ' set option to allow user to select an object
        ' on a locked layer
        Dim peo As New PromptEntityOptions("Pick an entity")
        ' Without this, an entity on a locked layer would be rejected at the pick.
        peo.AllowObjectOnLockedLayer = True
        Dim per As PromptEntityResult
        per = ed.GetEntity(peo)

        ' Escape or any other non-OK status ends in the else branch.
        If (per.Status = PromptStatus.OK) Then
            ed.WriteMessage(vbCrLf + "ObjectId of selected entity is: " _
                          + per.ObjectId.ToString)
        Else
            ed.WriteMessage(vbCrLf + "Entity not selected")
        End If

    End Sub


    ' Gets the selection first for a command
    <CommandMethod("demoPickfirst", CommandFlags.UsePickSet)> _
    Public Sub DemoPickfirstSelection()
        ' Get the current editor
        Dim ed = _
          Application.DocumentManager.MdiActiveDocument.Editor

        Dim pickFirstResult As PromptSelectionResult
        ' SelectImplied only reads the pre-selection and never prompts; it depends on the
        ' UsePickSet flag above.
        pickFirstResult = ed.SelectImplied()
        ' Every non-OK status, including an empty pre-selection, is reported as zero objects.
        If pickFirstResult.Status = PromptStatus.OK Then
            Dim selectionSet As SelectionSet = _
              pickFirstResult.Value
            ed.WriteMessage("Number of objects in Pickfirst" + _
              " selection: " & selectionSet.Count.ToString)
            If Not selectionSet Is Nothing Then
                selectionSet.Dispose()
            End If
        Else
            ed.WriteMessage("Number of objects in Pickfirst" + _
              " selection: 0")
        End If
    End Sub

    ' an example of using a selection set 
    <CommandMethod("demoSelSet")> _
    Public Sub DemoSelectionSet()

        ' Get the current editor
        Dim ed = _
          Application.DocumentManager.MdiActiveDocument.Editor

        ' declare two points to be used to define a crossing window
        Dim ptMin As New Point3d(1, 1, 0)
        ' The window runs from 1,1 to 7,7 at Z=0, a 6 by 6 square; entities inside it or crossing
        ' its edges are selected.
        Dim ptMax As New Point3d(7, 7, 0)
        Dim psr As _
             PromptSelectionResult = ed.SelectCrossingWindow( _
             ptMin, ptMax)
        ' When nothing crosses the window the status is not OK and zero is reported.
        If psr.Status = PromptStatus.OK Then

            Dim ss As SelectionSet = psr.Value

            ed.WriteMessage("Number of entites crossing window : " _
                         + ptMin.ToString + "," _
                         + ptMax.ToString + " = " _
                         + ss.Count.ToString)

            ' let user add the enities to the PICKFIRST selection set
            Dim pko As New PromptKeywordOptions("")
            pko.Message = vbLf + "Add entities to pick first set?"
            pko.Keywords.Add("Yes")
            pko.Keywords.Add("No")

            ' make it required user input to pick a keyword
            pko.AllowNone = False
            ' appends the list of keywords to the message that you setup
            ' above
            pko.AppendKeywordsToMessage = True

            ' execute and get the keyword option
            Dim pr As PromptResult
            pr = ed.GetKeywords(pko)

            ' check is user did not cancel
            If pr.Status = PromptStatus.OK Then
                ' Only Yes replaces the pickfirst set; No leaves it as it was.
                If pr.StringResult = "Yes" Then
                    ' These entities become the pickfirst set, so a later command started with
                    ' UsePickSet can use them.
                    ed.SetImpliedSelection(ss)
                End If
            End If

            ' discard the selection set
            If Not ss Is Nothing Then
                ' The set is disposed whichever keyword was given.
                ss.Dispose()
            End If
        Else
            ed.WriteMessage("Number of objects in Pickfirst" + _
              " selection: 0")
        End If

    End Sub

    <CommandMethod("demoLastPrev")> _
    Public Sub DemoLastPrev()

        ' Get the current editor
        Dim ed = _
          Application.DocumentManager.MdiActiveDocument.Editor

        Dim pko As New PromptKeywordOptions("")
        pko.Message = vbLf + "Get Last or Previous?"
        pko.Keywords.Add("Last")
        pko.Keywords.Add("Previous")

        ' make it required user input to pick a keyword
        pko.AllowNone = False
        ' appends the list of keywords to the message that you setup
        ' above
        pko.AppendKeywordsToMessage = True

        ' execute and get the keyword option
        Dim pr As PromptResult
        pr = ed.GetKeywords(pko)

        ' check is user did not cancel
        If pr.Status = PromptStatus.OK Then

            ' Only two keywords are accepted, so any OK answer other than Last means Previous.
            If pr.StringResult = "Last" Then
                Dim psr As PromptSelectionResult
                ' SelectLast picks the last entity added to the drawing.
                psr = ed.SelectLast
                If psr.Status = PromptStatus.OK Then
                    Dim ss As SelectionSet = psr.Value
                    ed.WriteMessage("Number of entites in Last  : " _
                         + ss.Count.ToString)

                    Dim id As ObjectId = ss.Item(0).ObjectId
                    ed.WriteMessage(vbCrLf + "ObjectId of Last entity = " _
                               + id.ToString)

                    If Not ss Is Nothing Then
                        ss.Dispose()
                    End If
                End If
            Else
                Dim psr As PromptSelectionResult
                ' SelectPrevious returns the set from the previous selection; the status is not OK
                ' when there was none.
                psr = ed.SelectPrevious
                If psr.Status = PromptStatus.OK Then
                    Dim ss As SelectionSet = psr.Value
                    ed.WriteMessage("Number of entites in Previous : " _
                         + ss.Count.ToString)

                    Dim id As ObjectId = ss.Item(0).ObjectId
                    ed.WriteMessage(vbCrLf + _
                        "ObjectId of first entity in Previous = " _
                               + id.ToString)

                    If Not ss Is Nothing Then
                        ss.Dispose()
                    End If
                End If
            End If
        End If
    End Sub

End Class
