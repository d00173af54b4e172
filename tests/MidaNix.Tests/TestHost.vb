Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Windows

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: drawings opened from their text, prompts answered through standard input,
''' and the palette set that the MIDANIX command opens.
''' </summary>
Module TestHost

    Function OpenDrawing(ParamArray lines As String()) As Document
        Dim path As String = IO.Path.GetTempFileName()
        File.WriteAllLines(path, lines)
        Return Application.DocumentManager.Open(path)
    End Function

    ''' <summary>Runs the action with the answers typed at its prompts; returns what it wrote.</summary>
    Function Answer(ByVal action As Action, ParamArray answers As String()) As String
        Dim written As New StringWriter
        Dim console As TextWriter = System.Console.Out
        PreviewAtPrompts.Clear()
        System.Console.SetIn(New Answers(String.Join(vbLf, answers) & vbLf))
        System.Console.SetOut(written)
        Try
            action()
        Finally
            System.Console.SetOut(console)
        End Try
        Return written.ToString()
    End Function

    ''' <summary>The SelectionPreview value at each prompt of the last Answer call.</summary>
    Public ReadOnly PreviewAtPrompts As New List(Of Object)

    Private Class Answers
        Inherits StringReader

        Public Sub New(ByVal text As String)
            MyBase.New(text)
        End Sub

        Public Overrides Function ReadLine() As String
            PreviewAtPrompts.Add(Application.GetSystemVariable("SelectionPreview"))
            Return MyBase.ReadLine()
        End Function
    End Class

    ''' <summary>Runs handler once on the first shown form that match accepts, from the window loop.</summary>
    Sub WhenShown(ByVal match As Func(Of Form, Boolean), ByVal handler As Action(Of Form))
        Dim onIdle As EventHandler = Nothing
        onIdle = Sub(sender, e)
                     Dim form = System.Windows.Forms.Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso match(f))
                     If form Is Nothing Then Return
                     RemoveHandler System.Windows.Forms.Application.Idle, onIdle
                     handler(form)
                 End Sub
        AddHandler System.Windows.Forms.Application.Idle, onIdle
    End Sub

    Private Function Fields(ByVal doc As Document, ByVal name As String) As String()
        Return doc.Database.Listing().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).
            Select(Function(l) l.Split("|"c).Select(Function(f) f.Trim()).ToArray()).
            First(Function(f) f(2) = name)
    End Function

    Function HandleOf(ByVal doc As Document, ByVal name As String) As String
        Return Fields(doc, name)(0)
    End Function

    Function StylesOf(ByVal doc As Document, ByVal name As String) As String
        Return Fields(doc, name)(3)
    End Function

    Function OpenPalette() As PaletteSet
        Call New Commands().ShowPalettes()
        System.Windows.Forms.Application.DoEvents()
        Return System.Windows.Forms.Application.OpenForms.OfType(Of PaletteSet)().Last()
    End Function

    ''' <summary>The palette set's panel of type T, on its tab brought to the front.</summary>
    Function PanelOf(Of T As Control)(ByVal palette As PaletteSet) As T
        Dim panel As T = palette.Controls.Find(GetType(T).Name, True).OfType(Of T)().Single()
        CType(panel.Parent.Parent, TabControl).SelectedTab = CType(panel.Parent, TabPage)
        Return panel
    End Function

    Function StyleButtons(ByVal panel As Control) As Button()
        Return panel.Controls.Find("gbStyles", True).Single().Controls.OfType(Of Button)().ToArray()
    End Function

End Module
