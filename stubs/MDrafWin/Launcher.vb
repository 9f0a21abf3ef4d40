' STAND-IN launcher: MDrafWin.exe DRAWING PICKS PROGRAM.exe [ARGS]. Loads the drawing and the
' picks, opens the host's window in the user32 stand-in, runs the program in this process (so
' that its GetObject finds MDrafWin.Application here), echoes its prompts to standard error and
' prints the drawing in the file's form when the program ends.
Imports System.IO
Imports System.Reflection

Module Launcher
    Function Main(ByVal args() As String) As Integer
        If args.Length < 3 Then
            Console.Error.WriteLine("usage: MDrafWin.exe DRAWING PICKS PROGRAM.exe [ARGS]")
            Return 2
        End If
        Session.Reset()
        Session.LoadDrawing(File.ReadAllText(args(0)))
        Session.LoadPicks(File.ReadAllText(args(1)))
        Session.Echo = True
        User32.Reset("M-Draf Spirit 2024 - " & Path.GetFileName(args(0)))
        ' The program may end with VB's End, so the drawing is printed when the process exits.
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() Console.Write(Session.Save())
        Dim program As Assembly = Assembly.LoadFrom(Path.GetFullPath(args(2)))
        User32.Install(program)
        Dim entry As MethodInfo = program.EntryPoint
        Dim rest() As String = args.Skip(3).ToArray()
        entry.Invoke(Nothing, If(entry.GetParameters().Length = 0, Nothing, New Object() {rest}))
        Return 0
    End Function
End Module
