''' <summary>
''' Runs the plug-in through the host's Main on typed lines. Console is shared, so the tests stay
''' in this one class, which xunit runs in turn.
''' </summary>
Public Class HostTests

    ' Lines 1 and 3 lie in or cross the window 1,1 to 7,7; line 2 passes beside it.
    Private Shared ReadOnly Drawing As String = String.Join(vbLf, "LINE", "0,0", "3,3", "", "LINE", "6.5,0", "9,2.5", "", "LINE", "2,5", "5,5", "")

    ''' <summary>
    ''' Joins the lines with line feeds as Console input, so a multi-line entry such as Drawing
    ''' becomes several typed lines, and returns all that Main wrote. A run without QUIT ends when
    ''' input runs out, because Main's loop stops on a null line.
    ''' </summary>
    Private Shared Function Run(ParamArray typed As String()) As String
        Dim output As New StringWriter()
        Console.SetIn(New StringReader(String.Join(vbLf, typed)))
        Console.SetOut(output)
        Host.Main({GetType(Webcast_2_User_Interaction_Demos.Webcast_2_User_Interaction_Demos.MyCommands).Assembly.Location})
        Return output.ToString()
    End Function

    ''' <summary>
    ''' Counts the occurrences of part that do not overlap, since n occurrences split the text into
    ''' n + 1 pieces; "a-a-a" split on "a" gives four pieces, so the count is 3.
    ''' </summary>
    Private Shared Function Count(text As String, part As String) As Integer
        Return text.Split(part).Length - 1
    End Function

    <Fact>
    Public Sub CommandsAreFoundUnderBothNames()
        Dim output = Run("MyCommand", "mycommandlocal", "MySessionCmd", "MySessionCmdLocal", "Nonsense", "QUIT")
        Assert.Equal(1, Count(output, "Unknown command"))
        Assert.Contains("Unknown command ""Nonsense"".", output)
    End Sub

    <Fact>
    Public Sub LispFunctionReturnsOne()
        ' The host writes each LISP result on the same line as its "Command: " prompt, so the
        ' string appears once for the global name and once for the local name.
        Assert.Equal(2, Count(Run("(MyLispFunction 5 ""a"")", "(MyLispFunctionLocal)"), "Command: 1" & vbLf))
    End Sub

    <Fact>
    Public Sub KeywordIsAskedUntilOneIsGiven()
        Dim output = Run("demoKeywords", "purple", "", "green", "demoKeywords", "*Cancel*")
        ' "purple" is refused with a message and the empty line is refused silently, so the first
        ' run asks three times and the second asks once. The second run is then cancelled.
        Assert.Equal(4, Count(output, "[Red/Green/Blue]: "))
        Assert.Equal(1, Count(output, "Invalid option keyword."))
        Assert.Contains("Your color = Green", output)
        Assert.Contains("Problem getting the color", output)
    End Sub

    <Fact>
    Public Sub DistanceIsMeasuredFromTheFirstPoint()
        ' "three" fails IsNumeric and is asked again; from (0,0,0) to (3,4,0) the distance is
        ' sqrt(9 + 16) = 5.
        Dim output = Run("demoDistance", "0,0,0", "three", "3,4,0", "demoDistance", "*Cancel*")
        Assert.Contains("X,Y,Z of first point = (0,0,0)", output)
        Assert.Contains("Invalid point.", output)
        Assert.Contains("Distance between points = 5", output)
        Assert.Contains("Problem getting first point", output)
    End Sub

    <Fact>
    Public Sub EntityIsPickedByAPointOnIt()
        Dim output = Run(Drawing, "demoGetEntity", "7,0.5", "demoGetEntity", "5,1")
        Assert.Contains("selected entity is: (2)", output)
        Assert.Contains("Entity not selected", output)
    End Sub

    <Fact>
    Public Sub CrossingWindowCountsTheLinesInOrAcrossIt()
        Dim output = Run(Drawing, "demoSelSet", "No", "demoPickfirst", "demoSelSet", "Yes", "demoPickfirst")
        Assert.Equal(2, Count(output, "(1,1,0),(7,7,0) = 2"))
        Assert.Contains("selection: 0" & vbLf & "Command: Number", output)
        Assert.Contains("selection: 2", output)
        Assert.Contains("Pickfirst selection: 0", Run("demoSelSet"))
    End Sub

    <Fact>
    Public Sub PickfirstSetIsKeptOnlyByUsePickSetCommands()
        ' demoKeywords lacks UsePickSet, so the host empties the pickfirst set before it runs and
        ' the last demoPickfirst sees 0.
        Dim output = Run(Drawing, "demoSelSet", "Yes", "demoPickfirst", "demoPickfirst", "demoKeywords", "Red", "demoPickfirst")
        Assert.Equal(2, Count(output, "selection: 2"))
        Assert.Equal(1, Count(output, "selection: 0"))
    End Sub

    <Fact>
    Public Sub LastAndPreviousAreTheNewestLineAndSelection()
        Dim output = Run(Drawing, "demoSelSet", "No", "demoLastPrev", "Previous", "demoLastPrev", "Last")
        Assert.Contains("Previous : 2" & vbCrLf & "ObjectId of first entity in Previous = (1)", output)
        Assert.Contains("Last  : 1" & vbCrLf & "ObjectId of Last entity = (3)", output)
        ' On an empty drawing, Skip(-1) leaves no lines and the previous set is empty, so both
        ' selections return Error.
        Assert.DoesNotContain("Number", Run("demoLastPrev", "Last", "demoLastPrev", "Previous"))
    End Sub

    <Fact>
    Public Sub SelectionTakesThePickfirstSetOrAsks()
        Assert.DoesNotContain("Select objects: ", Run(Drawing, "demoSelSet", "Yes", "MyPickFirst"))
        Dim output = Run(Drawing, "MyPickFirstLocal", "3,5", "20,20", "1,1", "", "demoLastPrev", "Previous")
        Assert.Equal(4, Count(output, "Select objects: "))
        Assert.Contains("Previous : 2" & vbCrLf & "ObjectId of first entity in Previous = (3)", output)
    End Sub
End Class
