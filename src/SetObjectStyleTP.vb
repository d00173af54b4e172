' Builds a panel that lists Civil 3D object types in a combo box and shows one button per style
' name of the chosen type, read from the active drawing's style collections. Picking a type sets
' the shared currObject and calls ReloadStyles, which disposes the old buttons, asks
' CreateStyleButtons for fresh ones and grows the group box to fit them. Setting the shared
' Variable property raises VariableChanged, whose handler clears the buttons. The shared fields
' let other code read the chosen type and the multiple-selection flag.
Imports System.Windows.Forms
Imports System
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports System.Collections.Generic
Imports Autodesk.Civil
Imports COMMON_TP

Public Class SetObjectStyleTP
    
    ''' <summary>
    ''' Text of the selected combo entry, which CreateStyleButtons compares against literal type
    ''' names; any other value yields no buttons.
    ''' </summary>
    Public Shared currObject As String = Nothing
    Public Shared SelectMultiple As Boolean = False

    Public Shared Event VariableChanged(ByVal currDwg As Integer)

    ''' <summary>
    ''' Backing store for Variable; assigning it directly skips the VariableChanged event.
    ''' </summary>
    Public Shared currDWG As Integer = 0
    Dim objectlist As New List(Of String)
    ''' <summary>
    ''' Holds the style buttons inside gbStyles; it is replaced by a new, empty array whenever
    ''' existing buttons are disposed.
    ''' </summary>
    Dim MyControlArray As ButtonArrayObjectStyle = Nothing

    ' Define the public property that raises the event whenever
    ' the variable is modified
    Public Shared Property Variable() As Integer
        Get
            Return currDWG
        End Get
        Set(ByVal value As Integer)
            currDWG = value
            RaiseEvent VariableChanged(currDWG)
        End Set
    End Property
    ''' <summary>
    ''' Refreshes currObject from the combo box and, if buttons exist, disposes them and shrinks
    ''' gbStyles to its one-row height of 49.
    ''' </summary>
    Private Sub varChange(ByVal newDwg As Integer) Handles Me.VariableChanged
        

        currObject = cbxObjectTypeSelector.Text

        ' With no buttons the current array is kept, so the dispose-and-replace step only runs
        ' when there is something to remove.
        If MyControlArray.Count > 0 Then
            For i As Integer = 0 To MyControlArray.Count - 1
                MyControlArray(i).Dispose()
            Next i
            MyControlArray = New ButtonArrayObjectStyle(Me.gbStyles)
            gbStyles.Size = New System.Drawing.Size(231, 49)
        End If

    End Sub

        Private Sub SetObjectStyleTP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            objectlist.Add("Alignments")
            objectlist.Add("Feature Lines")
            objectlist.Add("Pipes")
            objectlist.Add("Profiles")
            objectlist.Add("Profile Views")
            objectlist.Add("Section Views")
            objectlist.Add("Structures")
            objectlist.Add("Surfaces")
            objectlist.Sort()
            ' Created before DataSource is assigned, because binding the list can raise
            ' SelectedIndexChanged, whose handler reaches MyControlArray.Count.
            MyControlArray = New ButtonArrayObjectStyle(Me.gbStyles)
            Me.cbxObjectTypeSelector.DataSource = objectlist
            ' After sorting, "Alignments" is the first entry, so it becomes currObject when the
            ' panel opens.
            currObject = cbxObjectTypeSelector.Text
            Me.AutoScroll = True

        End Sub

        Private Sub cbxObjectTypeSelector_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxObjectTypeSelector.SelectedIndexChanged
            currObject = Me.cbxObjectTypeSelector.Text

            ReloadStyles()
        End Sub

        Private Sub chbxSelectMultiple_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chbxSelectMultiple.CheckedChanged
            ' Mirrors the check box into the shared flag so code outside this class can read it.
            If chbxSelectMultiple.Checked = True Then
                SelectMultiple = True
            Else
                SelectMultiple = False
            End If
        End Sub

    Private Sub CreateStyleButtons()
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim cvDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim styleNameList As New List(Of String)

        ' Opened only so styleId.GetObject has a transaction to read through; nothing is written,
        ' so it ends by disposal without Commit.
        Using mytrans As Transaction = db.TransactionManager.StartTransaction
            ' Each branch walks one style collection of the civil document and collects the Name
            ' of every style in it.
            If currObject = "Alignments" Then
                For Each styleId As ObjectId In cvDoc.Styles.AlignmentStyles
                    Dim alignStySel As AlignmentStyle = TryCast(styleId.GetObject(OpenMode.ForRead), AlignmentStyle)
                    styleNameList.Add(alignStySel.Name)
                Next
            ElseIf currObject = "Feature Lines" Then
                For Each styleId As ObjectId In cvDoc.Styles.FeatureLineStyles
                    Dim fStySel As FeatureLineStyle = TryCast(styleId.GetObject(OpenMode.ForRead), FeatureLineStyle)
                    styleNameList.Add(fStySel.Name)
                Next
            ElseIf currObject = "Parcels" Then
                For Each styleId As ObjectId In cvDoc.Styles.ParcelStyles
                    Dim parcelStySel As ParcelStyle = TryCast(styleId.GetObject(OpenMode.ForRead), ParcelStyle)
                    styleNameList.Add(parcelStySel.Name)
                Next
            ElseIf currObject = "Pipes" Then
                For Each styleId As ObjectId In cvDoc.Styles.PipeStyles
                    Dim pipeStySel As PipeStyle = TryCast(styleId.GetObject(OpenMode.ForRead), PipeStyle)
                    styleNameList.Add(pipeStySel.Name)
                Next
            ElseIf currObject = "Points" Then
                For Each styleId As ObjectId In cvDoc.Styles.PointStyles
                    Dim pointSty As PointStyle = TryCast(styleId.GetObject(OpenMode.ForRead), PointStyle)
                    styleNameList.Add(pointSty.Name)
                Next
            ElseIf currObject = "Profiles" Then
                For Each styleId As ObjectId In cvDoc.Styles.ProfileStyles
                    Dim ProfStySel As ProfileStyle = TryCast(styleId.GetObject(OpenMode.ForRead), ProfileStyle)
                    styleNameList.Add(ProfStySel.Name)
                Next
            ElseIf currObject = "Profile Views" Then
                For Each styleId As ObjectId In cvDoc.Styles.ProfileViewStyles
                    Dim ProfiViewSty As ProfileViewStyle = TryCast(styleId.GetObject(OpenMode.ForRead), ProfileViewStyle)
                    styleNameList.Add(ProfiViewSty.Name)
                Next
            ElseIf currObject = "Sections" Then
                For Each styleId As ObjectId In cvDoc.Styles.SectionStyles
                    Dim SectionSty As SectionStyle = TryCast(styleId.GetObject(OpenMode.ForRead), SectionStyle)
                    styleNameList.Add(SectionSty.Name)
                Next
            ElseIf currObject = "Section Views" Then
                For Each styleId As ObjectId In cvDoc.Styles.SectionViewStyles
                    Dim SectionViewSty As SectionViewStyle = TryCast(styleId.GetObject(OpenMode.ForRead), SectionViewStyle)
                    styleNameList.Add(SectionViewSty.Name)
                Next
            ElseIf currObject = "Structures" Then
                For Each styleId As ObjectId In cvDoc.Styles.StructureStyles
                    Dim structureSty As StructureStyle = TryCast(styleId.GetObject(OpenMode.ForRead), StructureStyle)
                    styleNameList.Add(structureSty.Name)
                Next
            ElseIf currObject = "Surfaces" Then
                For Each styleId As ObjectId In cvDoc.Styles.SurfaceStyles
                    Dim surfaceSty As SurfaceStyle = TryCast(styleId.GetObject(OpenMode.ForRead), SurfaceStyle)
                    styleNameList.Add(surfaceSty.Name)
                Next
            End If
        End Using

        ' Names are sorted so the buttons appear alphabetically, added top to bottom in that
        ' order.
        If styleNameList.Count > 0 Then
            styleNameList.Sort()
            For Each item As String In styleNameList
                Me.MyControlArray.AddNewButton(item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the style buttons for the current currObject; CreateStyleButtons only adds buttons,
    ''' so the old ones must be cleared here first.
    ''' </summary>
    Private Sub ReloadStyles()

        If MyControlArray.Count > 0 Then
            For i As Integer = 0 To MyControlArray.Count - 1
                MyControlArray(i).Dispose()
            Next i
            MyControlArray = New ButtonArrayObjectStyle(Me.gbStyles)
            ' 49 is the height that fits a single button, the starting point that the resize below
            ' grows from.
            gbStyles.Size = New System.Drawing.Size(231, 49)
        End If
        CreateStyleButtons()

        ' With zero or one button the group box keeps the 49 height set above, or its earlier size
        ' if nothing was cleared.
        If MyControlArray.Count > 1 Then
            ' Each button after the first adds its height and the gap above it; with 3 buttons the
            ' height is 49 + 46 + 16 = 111, and the width is always 231.
            gbStyles.Size = New System.Drawing.Size(231, 49 + (23 * (MyControlArray.Count - 1)) + (8 * (MyControlArray.Count - 1)))

        End If
    End Sub
End Class
