' Stand-in for the Civil 3D/AutoCAD API: the host application, its drawings and system variables.
Imports System.IO
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.ApplicationServices

Namespace Autodesk.AutoCAD.ApplicationServices.Core

    Public Class Application
        Private Shared ReadOnly Variables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {{"SelectionPreview", 3}}

        Public Shared ReadOnly Property DocumentManager As New DocumentCollection

        Public Shared Function GetSystemVariable(ByVal name As String) As Object
            ' A name that was never set throws KeyNotFoundException here, whereas AutoCAD raises
            ' its own exception for names it does not define.
            Return Variables(name)
        End Function

        Public Shared Sub SetSystemVariable(ByVal name As String, ByVal value As Object)
            ' Any name is stored here, while AutoCAD rejects names that are not its defined system
            ' variables.
            Variables(name) = value
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices

    Public Class Application
        Inherits Core.Application

        Public Shared Function ShowModalDialog(ByVal form As Form) As DialogResult
            Try
                Return form.ShowDialog()
            Catch ex As ObjectDisposedException When form.IsDisposed
                ' Mono disposes a dialog that closes itself while it loads; it ends as cancelled.
                Return DialogResult.Cancel
            End Try
        End Function
    End Class

    Public Class DocumentCollection
        Private Active As Document

        Public Event DocumentActivated As EventHandler(Of DocumentCollectionEventArgs)

        Public Property MdiActiveDocument As Document
            Get
                Return Active
            End Get
            Set(ByVal value As Document)
                If value Is Active Then Return
                Active = value
                RaiseEvent DocumentActivated(Me, New DocumentCollectionEventArgs(value))
            End Set
        End Property

        ''' <summary>
        ''' The host's part: reads a drawing file (see Database.Read) and makes it the active document.
        ''' </summary>
        Public Function Open(ByVal fileName As String) As Document
            Dim doc As New Document
            doc.Database.Read(File.ReadAllLines(fileName))
            MdiActiveDocument = doc
            Return doc
        End Function
    End Class

    Public Class DocumentCollectionEventArgs
        Inherits EventArgs

        Public ReadOnly Property Document As Document

        Public Sub New(ByVal doc As Document)
            Document = doc
        End Sub
    End Class

    Public Class Document
        Public ReadOnly Property Database As New Database
        Public ReadOnly Property Editor As Editor
        Friend ReadOnly CivilDocument As CivilDocument

        Friend Sub New()
            Editor = New Editor(Database)
            CivilDocument = New CivilDocument(Database)
        End Sub

        Public Function LockDocument() As DocumentLock
            Return New DocumentLock
        End Function
    End Class

    Public Class DocumentLock
        Implements IDisposable

        ''' <summary>
        ''' Disposing does nothing here, unlike AutoCAD, where disposing the lock releases the
        ''' document lock.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
