' Stand-in for the host program (Civil 3D on AutoCAD): opens a drawing file as the active
' document, prints its listing, loads the plug-in, runs the command of the given name and the
' window loop until the palette closes, then prints the listing again. Prompts and messages use
' this console. Usage: Host.exe DRAWING PLUGIN.dll COMMAND
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Forms = System.Windows.Forms

Module Host

    Function Main(ByVal args As String()) As Integer
        If args.Length <> 3 Then
            Console.Error.WriteLine("Usage: Host.exe DRAWING PLUGIN.dll COMMAND")
            Return 2
        End If
        Dim doc As Document = Application.DocumentManager.Open(args(0))
        Console.Write(doc.Database.Listing())

        ' The plug-in's own dependencies come from its folder, whatever version it asks for.
        Dim pluginFolder As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(args(1)))
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(sender, e)
                Dim file As String = IO.Path.Combine(pluginFolder, New AssemblyName(e.Name).Name & ".dll")
                Return If(IO.File.Exists(file), Assembly.LoadFrom(file), Nothing)
            End Function

        Dim command As MethodInfo = (From t In Assembly.LoadFrom(args(1)).GetTypes()
                                     From m In t.GetMethods()
                                     Where m.GetCustomAttributes(Of CommandMethodAttribute)().Any(Function(a) a.GlobalName.Equals(args(2), StringComparison.OrdinalIgnoreCase))
                                     Select m).FirstOrDefault()
        If command Is Nothing Then
            Console.Error.WriteLine("Unknown command: " & args(2))
            Return 1
        End If
        command.Invoke(If(command.IsStatic, Nothing, Activator.CreateInstance(command.DeclaringType)), Nothing)
        If Forms.Application.OpenForms.Count > 0 Then Forms.Application.Run(Forms.Application.OpenForms(0))

        Console.WriteLine()
        Console.Write(doc.Database.Listing())
        Return 0
    End Function

End Module
