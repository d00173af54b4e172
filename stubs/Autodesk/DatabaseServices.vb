' Stand-in for the Civil 3D/AutoCAD API: a drawing's database, its objects and transactions, in memory.
Imports System.Collections.ObjectModel
Imports System.Text
Imports Autodesk.Civil.DatabaseServices.Styles

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
    End Enum

    Public Structure ObjectId
        Friend ReadOnly Target As DBObject

        Friend Sub New(ByVal target As DBObject)
            Me.Target = target
        End Sub

        ''' <summary>
        ''' IsNull is Friend in this stub, while AutoCAD's ObjectId.IsNull is public, so plug-in
        ''' code cannot call it here.
        ''' </summary>
        Friend ReadOnly Property IsNull As Boolean
            Get
                Return Target Is Nothing
            End Get
        End Property

        ''' <summary>
        ''' Opens the object through the top transaction of its database; there must be one.
        ''' </summary>
        Public Function GetObject(ByVal mode As OpenMode) As DBObject
            ' With no active transaction this stub throws InvalidOperationException, and a null id
            ' fails on Target with a NullReferenceException; AutoCAD throws its own
            ' Runtime.Exception in both cases.
            Dim tr As Transaction = Target.Database.TransactionManager.TopTransaction
            If tr Is Nothing Then Throw New InvalidOperationException("No transaction is active.")
            tr.Open(Target, mode)
            Return Target
        End Function
    End Structure

    Public Class ObjectIdCollection
        Inherits Collection(Of ObjectId)
    End Class

    Public MustInherit Class DBObject
        Friend Database As Database
        Friend Handle As Long
        Friend Kind As String
        Friend Parent As DBObject
        Friend OpenIn As Transaction
        Friend WriteEnabled As Boolean
        Private ReadOnly Ids As New Dictionary(Of String, ObjectId)

        ''' <summary>
        ''' AutoCAD's DBObject has no Name property; this stub gives every object one so that
        ''' drawing lines and listings can refer to it.
        ''' </summary>
        Public Property Name As String

        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return New ObjectId(Me)
            End Get
        End Property

        ''' <summary>The names of the style ids the object carries, in the order a drawing file gives them.</summary>
        Friend Overridable ReadOnly Property StyleKeys As String()
            Get
                Return {}
            End Get
        End Property

        Public Sub UpgradeOpen()
            CheckOpen()
            WriteEnabled = True
        End Sub

        Public Sub DowngradeOpen()
            CheckOpen()
            WriteEnabled = False
        End Sub

        Private Sub CheckOpen()
            If OpenIn Is Nothing Then Throw New InvalidOperationException("The object is not open.")
        End Sub

        Friend Function GetId(ByVal key As String) As ObjectId
            Dim id As ObjectId = Nothing
            Ids.TryGetValue(key, id)
            Return id
        End Function

        ''' <summary>
        ''' Sets an id on an object open for write; the top transaction can undo it.
        ''' </summary>
        Friend Sub SetId(ByVal key As String, ByVal value As ObjectId)
            CheckOpen()
            If Not WriteEnabled Then Throw New InvalidOperationException("The object is not open for write.")
            Dim old As ObjectId = GetId(key)
            Database.TransactionManager.TopTransaction.Undo.Add(Sub() Ids(key) = old)
            Ids(key) = value
        End Sub

        Friend Sub InitId(ByVal key As String, ByVal value As ObjectId)
            Ids(key) = value
        End Sub
    End Class

    Public MustInherit Class Entity
        Inherits DBObject
    End Class

    Public Class Transaction
        Implements IDisposable

        Private ReadOnly Manager As TransactionManager
        Private ReadOnly Parent As Transaction
        Friend ReadOnly Undo As New List(Of Action)
        Private ReadOnly Opened As New List(Of DBObject)
        Private Ended As Boolean

        Friend Sub New(ByVal manager As TransactionManager, ByVal parent As Transaction)
            Me.Manager = manager
            Me.Parent = parent
        End Sub

        Friend Sub Open(ByVal obj As DBObject, ByVal mode As OpenMode)
            If obj.OpenIn Is Nothing Then
                obj.OpenIn = Me
                Opened.Add(obj)
            End If
            If mode = OpenMode.ForWrite Then obj.WriteEnabled = True
        End Sub

        ''' <summary>
        ''' Keeps the changes; a nested transaction hands them, and its open objects, to the outer one.
        ''' </summary>
        Public Sub Commit()
            If Ended Then Throw New InvalidOperationException("The transaction has ended.")
            If Parent IsNot Nothing Then
                Parent.Undo.AddRange(Undo)
                For Each obj As DBObject In Opened
                    obj.OpenIn = Parent
                Next
                Parent.Opened.AddRange(Opened)
                Opened.Clear()
            End If
            Finish()
        End Sub

        ''' <summary>Rolls back every change made through this transaction.</summary>
        Private Sub Abort()
            ' Abort is private in this stub, so only Dispose of an uncommitted transaction rolls
            ' back, while AutoCAD's Transaction.Abort is public.
            For i As Integer = Undo.Count - 1 To 0 Step -1
                Undo(i)()
            Next
            Finish()
        End Sub

        Private Sub Finish()
            For Each obj As DBObject In Opened
                obj.OpenIn = Nothing
                obj.WriteEnabled = False
            Next
            Ended = True
            Manager.Ended(Me)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Not Ended Then Abort()
        End Sub
    End Class

    Public Class TransactionManager
        Private ReadOnly Active As New List(Of Transaction)

        Public Function StartTransaction() As Transaction
            Dim tr As New Transaction(Me, TopTransaction)
            Active.Add(tr)
            Return tr
        End Function

        Public ReadOnly Property TopTransaction As Transaction
            Get
                Return If(Active.Count = 0, Nothing, Active(Active.Count - 1))
            End Get
        End Property

        Friend Sub Ended(ByVal tr As Transaction)
            Active.Remove(tr)
        End Sub
    End Class

    Public Class Database
        Public ReadOnly Property TransactionManager As New TransactionManager
        Private ReadOnly Objects As New List(Of DBObject)

        ''' <summary>
        ''' Reads a drawing in its plain text form, one object a line: kind | name | styles | parent.
        ''' The kind is a class name (Alignment, TinSurface, GeneralSegmentLabel, AlignmentStyle...)
        ''' or a label style kind ending in LabelStyle (GeneralCurveLabelStyle...). Styles are named,
        ''' separated by commas; the parent is an earlier object, or for a label style its parent style.
        ''' Blank lines and lines starting with # are skipped.
        ''' </summary>
        Public Sub Read(ByVal lines As IEnumerable(Of String))
            For Each line As String In lines
                If line.Trim() = "" OrElse line.TrimStart().StartsWith("#") Then Continue For
                Dim f As String() = line.Split("|"c).Select(Function(s) s.Trim()).ToArray()
                Dim type As Type = GetType(Database).Assembly.GetType("Autodesk.Civil.DatabaseServices." & f(0))
                If type Is Nothing Then type = GetType(Database).Assembly.GetType("Autodesk.Civil.DatabaseServices.Styles." & f(0))
                If type Is Nothing AndAlso f(0).EndsWith("LabelStyle") Then type = GetType(LabelStyle)
                If type Is Nothing OrElse type.IsAbstract Then Throw New FormatException("Unknown kind: " & line)
                Dim obj As DBObject = CType(Activator.CreateInstance(type), DBObject)
                obj.Kind = f(0)
                obj.Name = f(1)
                If f.Length > 3 AndAlso f(3) <> "" Then obj.Parent = Named(f(3), TypeOf obj Is StyleBase, line)
                obj.Database = Me
                obj.Handle = &H100 + Objects.Count
                Objects.Add(obj)
                If f.Length > 2 AndAlso f(2) <> "" Then
                    Dim styleNames As String() = f(2).Split(","c)
                    For i As Integer = 0 To styleNames.Length - 1
                        obj.InitId(obj.StyleKeys(i), Named(styleNames(i).Trim(), True, line).ObjectId)
                    Next
                End If
            Next
        End Sub

        Private Function Named(ByVal name As String, ByVal style As Boolean, ByVal line As String) As DBObject
            Dim found As DBObject = Objects.LastOrDefault(Function(o) o.Name = name AndAlso (TypeOf o Is StyleBase) = style)
            If found Is Nothing Then Throw New FormatException("Unknown name '" & name & "': " & line)
            Return found
        End Function

        ''' <summary>One line an object: handle | kind | name | styles | parent.</summary>
        Public Function Listing() As String
            Dim text As New StringBuilder
            For Each obj As DBObject In Objects
                Dim styles = obj.StyleKeys.Select(Function(k) obj.GetId(k)).Select(Function(id) If(id.IsNull, "", id.Target.Name))
                Dim parentName As String = If(obj.Parent Is Nothing, "", obj.Parent.Name)
                text.AppendLine(String.Join(" | ", obj.Handle.ToString("X"), obj.Kind, obj.Name, String.Join(", ", styles), parentName).TrimEnd(" "c, "|"c))
            Next
            Return text.ToString()
        End Function

        Friend Function Find(ByVal handle As String) As DBObject
            Return Objects.FirstOrDefault(Function(o) o.Handle.ToString("X").Equals(handle, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>The ids of the objects of a type, in drawing order: all of them, or those under parent.</summary>
        Friend Function IdsOf(ByVal type As Type, ByVal parent As DBObject, Optional ByVal kind As String = Nothing) As ObjectIdCollection
            Dim ids As New ObjectIdCollection
            For Each obj As DBObject In Objects
                If type.IsInstanceOfType(obj) AndAlso (parent Is Nothing OrElse obj.Parent Is parent) AndAlso (kind Is Nothing OrElse obj.Kind = kind AndAlso obj.Parent Is Nothing) Then ids.Add(obj.ObjectId)
            Next
            Return ids
        End Function
    End Class

    Public NotInheritable Class HostApplicationServices
        ''' <summary>
        ''' Read-only here and always the active document's database, while AutoCAD's
        ''' WorkingDatabase can be set to another database.
        ''' </summary>
        Public Shared ReadOnly Property WorkingDatabase As Database
            Get
                Return ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            End Get
        End Property
    End Class

End Namespace
