' Stand-in for the Civil 3D/AutoCAD API: the command line, with prompts read from standard input.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.AutoCAD.EditorInput

    ''' <summary>
    ''' Only three of AutoCAD's prompt statuses exist here, so Error, Keyword and the others never
    ''' come back from this stub.
    ''' </summary>
    Public Enum PromptStatus
        Cancel = -5002
        None = 5000
        OK = 5100
    End Enum

    Public Class PromptOptions
        Public Property Message As String
        Public Property AllowNone As Boolean

        Public Sub New(ByVal message As String)
            Me.Message = message
        End Sub
    End Class

    Public Class PromptEntityOptions
        Inherits PromptOptions

        Friend RejectMessage As String
        Private ReadOnly Allowed As New List(Of KeyValuePair(Of Type, Boolean))

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub SetRejectMessage(ByVal message As String)
            RejectMessage = message
        End Sub

        ''' <summary>
        ''' AutoCAD throws when AddAllowedClass is called before SetRejectMessage; this stub records
        ''' the class without that check.
        ''' </summary>
        Public Sub AddAllowedClass(ByVal type As Type, ByVal exactMatch As Boolean)
            Allowed.Add(New KeyValuePair(Of Type, Boolean)(type, exactMatch))
        End Sub

        Friend Function Admits(ByVal type As Type) As Boolean
            Return Allowed.Count = 0 OrElse Allowed.Any(Function(a) If(a.Value, a.Key Is type, a.Key.IsAssignableFrom(type)))
        End Function
    End Class

    Public Class PromptKeywordOptions
        Inherits PromptOptions

        Public ReadOnly Property Keywords As New KeywordCollection

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>
    ''' Keywords are plain strings here, while AutoCAD's KeywordCollection holds Keyword objects
    ''' added with global and local names.
    ''' </summary>
    Public Class KeywordCollection
        Inherits System.Collections.ObjectModel.Collection(Of String)

        Public Property [Default] As String
    End Class

    Public Class PromptResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property StringResult As String

        Friend Sub New(ByVal status As PromptStatus, ByVal stringResult As String)
            Me.Status = status
            Me.StringResult = stringResult
        End Sub
    End Class

    Public Class PromptEntityResult
        Inherits PromptResult

        Public ReadOnly Property ObjectId As ObjectId

        Friend Sub New(ByVal status As PromptStatus, ByVal id As ObjectId)
            MyBase.New(status, Nothing)
            ObjectId = id
        End Sub
    End Class

    Public Class Editor
        Private ReadOnly Database As Database

        Friend Sub New(ByVal db As Database)
            Database = db
        End Sub

        Public Sub WriteMessage(ByVal message As String)
            Console.Write(message)
        End Sub

        ''' <summary>Shows the message and reads a line; Nothing for Esc or the end of input.</summary>
        Private Function Ask(ByVal message As String) As String
            WriteMessage(message)
            Dim line As String = Console.ReadLine()
            If line Is Nothing OrElse line.Contains(ChrW(27)) OrElse line.Trim().Equals("Esc", StringComparison.OrdinalIgnoreCase) Then Return Nothing
            Return line.Trim()
        End Function

        ''' <summary>
        ''' An object's handle picks it; Enter gives None where AllowNone, Esc gives Cancel.
        ''' </summary>
        Public Function GetEntity(ByVal options As PromptEntityOptions) As PromptEntityResult
            Do
                Dim answer As String = Ask(options.Message)
                If answer Is Nothing Then Return New PromptEntityResult(PromptStatus.Cancel, Nothing)
                If answer = "" Then
                    If options.AllowNone Then Return New PromptEntityResult(PromptStatus.None, Nothing)
                    Continue Do
                End If
                ' An object is picked by typing its hex handle, matched in any case, in place of
                ' AutoCAD's pick on screen.
                Dim picked As DBObject = Database.Find(answer)
                If TypeOf picked IsNot Entity Then
                    WriteMessage(vbLf & "*Invalid selection*")
                ElseIf Not options.Admits(picked.GetType()) Then
                    WriteMessage(options.RejectMessage)
                Else
                    Return New PromptEntityResult(PromptStatus.OK, picked.ObjectId)
                End If
            Loop
        End Function

        ''' <summary>
        ''' Takes a keyword or its capital letters in any case; Enter takes the default, Esc cancels.
        ''' </summary>
        Public Function GetKeywords(ByVal options As PromptKeywordOptions) As PromptResult
            Dim message As String = options.Message.TrimEnd(" "c, ":"c) & " [" & String.Join("/", options.Keywords) & "] <" & options.Keywords.Default & ">: "
            Do
                Dim answer As String = Ask(message)
                If answer Is Nothing Then Return New PromptResult(PromptStatus.Cancel, Nothing)
                If answer = "" AndAlso options.Keywords.Default IsNot Nothing Then Return New PromptResult(PromptStatus.OK, options.Keywords.Default)
                For Each keyword As String In options.Keywords
                    Dim capitals As New String(keyword.Where(AddressOf Char.IsUpper).ToArray())
                    If answer.Equals(keyword, StringComparison.OrdinalIgnoreCase) OrElse answer.Equals(capitals, StringComparison.OrdinalIgnoreCase) Then
                        Return New PromptResult(PromptStatus.OK, keyword)
                    End If
                Next
                WriteMessage(vbLf & "Invalid option keyword.")
            Loop
        End Function
    End Class

End Namespace
