' A stand-in for AutoCAD: a console host that loads the plug-in and runs its commands from typed lines.

''' <summary>
''' Loads the plug-in at args(0) and runs what is typed until QUIT or the end of input.
''' </summary>
Public Module Host

    Public Sub Main(args As String())
        Dim activeDocument As New Document()
        Core.Application.DocumentManager.MdiActiveDocument = activeDocument
        Dim plugin = Assembly.LoadFrom(args(0))
        Dim applications = (From type In plugin.GetTypes()
                            Where type.IsClass AndAlso GetType(IExtensionApplication).IsAssignableFrom(type)
                            Select CType(Activator.CreateInstance(type), IExtensionApplication)).ToList()
        applications.ForEach(Sub(application) application.Initialize())

        ' Commands and LISP functions by their global and local names, in any case.
        Dim commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
        Dim functions As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
        For Each method In plugin.GetTypes().SelectMany(Function(type) type.GetMethods())
            Dim command = method.GetCustomAttribute(Of CommandMethodAttribute)()
            Dim lispFunction = method.GetCustomAttribute(Of LispFunctionAttribute)()
            If command IsNot Nothing Then commands(command.GlobalName) = method : commands(If(command.LocalName, command.GlobalName)) = method
            If lispFunction IsNot Nothing Then functions(lispFunction.GlobalName) = method : functions(lispFunction.LocalName) = method
        Next

        ' One instance of each class whose commands run, made at first use.
        Dim instances As New Dictionary(Of Type, Object)
        Dim run = Function(method As MethodInfo, arguments As Object())
                      If Not instances.ContainsKey(method.DeclaringType) Then instances(method.DeclaringType) = Activator.CreateInstance(method.DeclaringType)
                      Return method.Invoke(instances(method.DeclaringType), arguments)
                  End Function

        Do
            Console.Out.Write("Command: ")
            Dim typed = Console.In.ReadLine()?.Trim()
            If typed Is Nothing OrElse UCase(typed) = "QUIT" Then Exit Do
            Dim words = typed.Trim("("c, ")"c).Split(" "c, StringSplitOptions.RemoveEmptyEntries)
            If typed.StartsWith("(") AndAlso words.Length > 0 AndAlso functions.ContainsKey(words(0)) Then
                Console.Out.WriteLine(run(functions(words(0)), {New ResultBuffer(words.Skip(1).ToArray())}))
            ElseIf commands.ContainsKey(typed) Then
                If (commands(typed).GetCustomAttribute(Of CommandMethodAttribute)().Flags And CommandFlags.UsePickSet) = 0 Then activeDocument.PickfirstSet.Clear()
                run(commands(typed), Nothing)
                Console.Out.WriteLine()
            ElseIf UCase(typed) = "LINE" Then
                DrawLines(activeDocument)
            ElseIf typed <> "" Then
                Console.Out.WriteLine("Unknown command """ & typed & """.")
            End If
        Loop
        applications.ForEach(Sub(application) application.Terminate())
    End Sub

    ' The host's own LINE command: each two points in turn add one line, until an empty line.
    Private Sub DrawLines(activeDocument As Document)
        Dim startPoint = activeDocument.Editor.AskPoint("Specify first point: ", True)
        Do While startPoint.Status = PromptStatus.OK
            Dim endPoint = activeDocument.Editor.AskPoint("Specify next point: ", True)
            If endPoint.Status = PromptStatus.OK Then activeDocument.Lines.Add(New Line With {.ObjectId = New ObjectId With {.Number = activeDocument.Lines.Count + 1}, .StartPoint = startPoint.Value, .EndPoint = endPoint.Value})
            startPoint = endPoint
        Loop
    End Sub

End Module
