' Drives a panel that lists the label styles of the active Civil 3D drawing as a column of
' buttons, one group of styles per label type picked in a combo box. Load fills and sorts the
' label type list, creates the button array inside gbStyles and binds the list. After that, each
' change of selection stores the type name in the shared currObject and calls ReloadStyles.
' ReloadStyles disposes the old buttons, has CreateStyleButtons read the matching style collection
' inside a transaction, and then grows gbStyles to fit the new buttons. The shared Variable
' property raises VariableChanged, whose handler here empties the panel without rebuilding it.
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

''' <summary>
''' Its fields currObject, SelectMultiple and currDWG are Shared, so every instance of the panel,
''' and any other code, sees one value for each.
''' </summary>
Public Class SetLabelStyleTP

    ''' <summary>
    ''' Names of the label types offered in cbxLabelTypeSelector; it is filled once in Load and used
    ''' as the combo box DataSource, so its order is the order shown. Each name must match one of
    ''' the string tests in CreateStyleButtons, or that selection produces no buttons.
    ''' </summary>
    Dim labelList As New List(Of String)

    ''' <summary>
    ''' Label type most recently taken from the combo box text; CreateStyleButtons chooses its style
    ''' collection from this string. Being Shared, it holds one value for all instances, and a value
    ''' set by other code is used on the next rebuild.
    ''' </summary>
    Public Shared currObject As String = Nothing
    ''' <summary>
    ''' Mirrors chbxSelectMultiple; it is only written in this class, and being Shared it can be
    ''' read without a reference to the panel.
    ''' </summary>
    Public Shared SelectMultiple As Boolean = False

    ''' <summary>
    ''' Button array placed in gbStyles; it is replaced by a new instance each time its buttons are
    ''' disposed, rather than emptied.
    ''' </summary>
    Private MyControlArray As ButtonArrayLabelStyle = Nothing

    ''' <summary>
    ''' Load itself never calls ReloadStyles, so buttons appear here only if binding the DataSource
    ''' raises SelectedIndexChanged.
    ''' </summary>
    Private Sub SetLabelStyleTP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        labelList.Add("Curve")
        labelList.Add("Line")
        labelList.Add("Note")
        labelList.Add("Pipe Cross Section")
        labelList.Add("Pipe Plan/Profile")
        labelList.Add("Profile View Depth")
        labelList.Add("Profile View Station/Elevation")
        labelList.Add("Structure Plan")
        labelList.Add("Structure Profile")
        labelList.Add("Structure Section")
        labelList.Add("Surface Contour")
        labelList.Add("Surface Slope")
        labelList.Add("Surface Spot Elevation")
        ' Sorting before binding fixes the display order; with the names above, "Curve" sorts
        ' first and becomes the initial selection.
        labelList.Sort()
        ' The array must exist before DataSource is set: binding can raise SelectedIndexChanged,
        ' whose handler reaches ReloadStyles and reads MyControlArray.Count, which would fail on
        ' Nothing.
        MyControlArray = New ButtonArrayLabelStyle(gbStyles)
        cbxLabelTypeSelector.DataSource = labelList

        ' Copies the bound item's text so currObject is set even if no SelectedIndexChanged was
        ' raised during binding.
        currObject = cbxLabelTypeSelector.Text

        ' Lets the panel scroll when gbStyles grows taller than the visible area after a reload.
        Me.AutoScroll = True

    End Sub
    ''' <summary>
    ''' Every selection change rebuilds the buttons; currObject must be updated first because
    ''' CreateStyleButtons reads it rather than the combo box.
    ''' </summary>
    Private Sub cbxLabelTypeSelector_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxLabelTypeSelector.SelectedIndexChanged
        currObject = cbxLabelTypeSelector.Text

        ReloadStyles()
    End Sub
    ''' <summary>
    ''' Keeps the shared flag in step with the checkbox on each toggle.
    ''' </summary>
    Private Sub chbxSelectMultiple_CheckedChanged(sender As Object, e As System.EventArgs) Handles chbxSelectMultiple.CheckedChanged
        If chbxSelectMultiple.Checked Then
            SelectMultiple = True
        Else
            SelectMultiple = False
        End If
    End Sub
    ''' <summary>
    ''' Reads the style names for the label type in currObject and adds one button per name, in
    ''' sorted order. Each top-level style is listed along with its child styles, one level deep;
    ''' children of children are not read. An unmatched currObject leaves the list empty and adds
    ''' nothing. The method only adds buttons and relies on ReloadStyles to remove the previous ones
    ''' first.
    ''' </summary>
    Private Sub CreateStyleButtons()
        ' The transaction is started on the active document's database and
        ' CivilApplication.ActiveDocument supplies the style collections, so both refer to the
        ' drawing that is current when the method runs.
        Dim currDB As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim currDocStyleCol As CivilDocument = CivilApplication.ActiveDocument

        ' Collects top-level and child style names together; duplicate names are not removed, so a
        ' name found twice gives two buttons.
        Dim styleList As New List(Of String)

        ' Each label type has its own set of five variables: the parent style, its id, a child
        ' style, the child's id and the child index. Only the set for the matched branch is used
        ' in a given call.
        Dim GenericCurveLabels As LabelStyle
        Dim GenericCurveLabelIds As ObjectId
        Dim GenericCurveChkLabels As LabelStyle
        Dim GenericCurveChkLabelIds As ObjectId
        Dim GenericCurveChkLabelsIndex As Integer

        Dim GenericLineLabels As LabelStyle
        Dim GenericLineLabelIds As ObjectId
        Dim GenericLineChkLabels As LabelStyle
        Dim GenericLineChkLabelIds As ObjectId
        Dim GenericLineChkLabelsIndex As Integer

        Dim GenericNoteLabels As LabelStyle
        Dim GenericNoteLabelIds As ObjectId
        Dim GenericNoteChkLabels As LabelStyle
        Dim GenericNoteChkLabelIds As ObjectId
        Dim GenericNoteChkLabelsIndex As Integer

        Dim ParcelAreaLabels As LabelStyle
        Dim ParcelAreaLabelIds As ObjectId
        Dim ParcelAreaChkLabels As LabelStyle
        Dim ParcelAreaChkLabelIds As ObjectId
        Dim ParcelAreaChkLabelsIndex As Integer

        Dim ParcelCurveLabels As LabelStyle
        Dim ParcelCurveLabelIds As ObjectId
        Dim ParcelCurveChkLabels As LabelStyle
        Dim ParcelCurveChkLabelIds As ObjectId
        Dim ParcelCurveChkLabelsIndex As Integer

        Dim ParcelLineLabels As LabelStyle
        Dim ParcelLineLabelIds As ObjectId
        Dim ParcelLineChkLabels As LabelStyle
        Dim ParcelLineChkLabelIds As ObjectId
        Dim ParcelLineChkLabelsIndex As Integer

        Dim PipeCrossSectionLabels As LabelStyle
        Dim PipeCrossSectionLabelIds As ObjectId
        Dim PipeCrossSectionChkLabels As LabelStyle
        Dim PipeCrossSectionChkLabelIds As ObjectId
        Dim PipeCrossSectionChkLabelsIndex As Integer

        Dim PipePlanProfileLabels As LabelStyle
        Dim PipePlanProfileLabelIds As ObjectId
        Dim PipePlanProfileChkLabels As LabelStyle
        Dim PipePlanProfileChkLabelIds As ObjectId
        Dim PipePlanProfileChkLabelsIndex As Integer

        Dim ProfileDepthLabels As LabelStyle
        Dim ProfileDepthLabelIds As ObjectId
        Dim ProfileDepthChkLabels As LabelStyle
        Dim ProfileDepthChkLabelIds As ObjectId
        Dim ProfileDepthChkLabelsIndex As Integer

        Dim ProfileStationElevationLabels As LabelStyle
        Dim ProfileStationElevationLabelIds As ObjectId
        Dim ProfileStationElevationChkLabels As LabelStyle
        Dim ProfileStationElevationChkLabelIds As ObjectId
        Dim ProfileStationElevationChkLabelsIndex As Integer

        Dim StructureLabels As LabelStyle
        Dim StructureLabelIds As ObjectId
        Dim StructureChkLabels As LabelStyle
        Dim StructureChkLabelIds As ObjectId
        Dim StructureChkLabelsIndex As Integer

        Dim SurfaceContourLabels As LabelStyle
        Dim SurfaceContourLabelIds As ObjectId
        Dim SurfaceContourChkLabels As LabelStyle
        Dim SurfaceContourChkLabelIds As ObjectId
        Dim SurfaceContourChkLabelsIndex As Integer

        Dim SurfaceSlopeLabels As LabelStyle
        Dim SurfaceSlopeLabelIds As ObjectId
        Dim SurfaceSlopeChkLabels As LabelStyle
        Dim SurfaceSlopeChkLabelIds As ObjectId
        Dim SurfaceSlopeChkLabelsIndex As Integer

        Dim SurfaceSpotElevationLabels As LabelStyle
        Dim SurfaceSpotElevationLabelIds As ObjectId
        Dim SurfaceSpotElevationChkLabels As LabelStyle
        Dim SurfaceSpotElevationChkLabelIds As ObjectId
        Dim SurfaceSpotElevationChkLabelsIndex As Integer

        ' Objects are opened ForRead inside this transaction and only their names are kept, so
        ' ending the Using block without Commit discards nothing; the names are plain strings that
        ' outlive the opened objects.
        Using currentTransaction As Transaction = currDB.TransactionManager.StartTransaction

            ' Branches compare currObject exactly, case included, with the combo box texts; each
            ' branch repeats the same walk over a different style collection.
            If currObject = "Curve" Then

                ' For each top-level style id, the style is opened and its name added, then
                ' indices 0 to ChildrenCount - 1 give the child ids. For example, a collection
                ' with styles A (children A1, A2) and B yields A, A1, A2, B before the sort.
                For Each GenericCurveLabelIds In currDocStyleCol.Styles.LabelStyles.GeneralCurveLabelStyles
                    GenericCurveLabels = TryCast(GenericCurveLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                    styleList.Add(GenericCurveLabels.Name)
                    If GenericCurveLabels.ChildrenCount > 0 Then
                        For GenericCurveChkLabelsIndex = 0 To GenericCurveLabels.ChildrenCount - 1 Step 1
                            GenericCurveChkLabelIds = GenericCurveLabels(GenericCurveChkLabelsIndex)
                            GenericCurveChkLabels = TryCast(GenericCurveChkLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                            styleList.Add(GenericCurveChkLabels.Name)
                        Next
                    End If
                Next
            ElseIf currObject = "Line" Then

                For Each GenericLineLabelIds In currDocStyleCol.Styles.LabelStyles.GeneralLineLabelStyles
                    GenericLineLabels = TryCast(GenericLineLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                    styleList.Add(GenericLineLabels.Name)
                    If GenericLineLabels.ChildrenCount > 0 Then
                        For GenericLineChkLabelsIndex = 0 To GenericLineLabels.ChildrenCount - 1 Step 1
                            GenericLineChkLabelIds = GenericLineLabels(GenericLineChkLabelsIndex)
                            GenericLineChkLabels = TryCast(GenericLineChkLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                            styleList.Add(GenericLineChkLabels.Name)
                        Next
                    End If
                Next
            ElseIf currObject = "Note" Then

                For Each GenericNoteLabelIds In currDocStyleCol.Styles.LabelStyles.GeneralNoteLabelStyles
                    GenericNoteLabels = TryCast(GenericNoteLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                    styleList.Add(GenericNoteLabels.Name)
                    If GenericNoteLabels.ChildrenCount > 0 Then
                        For GenericNoteChkLabelsIndex = 0 To GenericNoteLabels.ChildrenCount - 1 Step 1
                            GenericNoteChkLabelIds = GenericNoteLabels(GenericNoteChkLabelsIndex)
                            GenericNoteChkLabels = TryCast(GenericNoteChkLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                            styleList.Add(GenericNoteChkLabels.Name)
                        Next
                    End If
                Next
            ElseIf currObject = "Parcel Area" Then

                ' The three parcel strings are not in labelList, so these branches run only when
                ' currObject, a Public Shared field, has been set to them by other code.
                For Each ParcelAreaLabelIds In currDocStyleCol.Styles.LabelStyles.ParcelLabelStyles.AreaLabelStyles
                    ParcelAreaLabels = TryCast(ParcelAreaLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                    styleList.Add(ParcelAreaLabels.Name)
                    If ParcelAreaLabels.ChildrenCount > 0 Then
                        For ParcelAreaChkLabelsIndex = 0 To ParcelAreaLabels.ChildrenCount - 1 Step 1
                            ParcelAreaChkLabelIds = ParcelAreaLabels(ParcelAreaChkLabelsIndex)
                            ParcelAreaChkLabels = TryCast(ParcelAreaChkLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                            styleList.Add(ParcelAreaChkLabels.Name)
                        Next
                    End If
                Next
            ElseIf currObject = "Parcel Curve" Then

                For Each ParcelCurveLabelIds In currDocStyleCol.Styles.LabelStyles.ParcelLabelStyles.CurveLabelStyles
                    ParcelCurveLabels = TryCast(ParcelCurveLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                    styleList.Add(ParcelCurveLabels.Name)
                    If ParcelCurveLabels.ChildrenCount > 0 Then
                        For ParcelCurveChkLabelsIndex = 0 To ParcelCurveLabels.ChildrenCount - 1 Step 1
                            ParcelCurveChkLabelIds = ParcelCurveLabels(ParcelCurveChkLabelsIndex)
                            ParcelCurveChkLabels = TryCast(ParcelCurveChkLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                            styleList.Add(ParcelCurveChkLabels.Name)
                        Next
                    End If
                Next
            ElseIf currObject = "Parcel Line" Then

                For Each ParcelLineLabelIds In currDocStyleCol.Styles.LabelStyles.ParcelLabelStyles.LineLabelStyles
                    ParcelLineLabels = TryCast(ParcelLineLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                    styleList.Add(ParcelLineLabels.Name)
                    If ParcelLineLabels.ChildrenCount > 0 Then
                        For ParcelLineChkLabelsIndex = 0 To ParcelLineLabels.ChildrenCount - 1 Step 1
                            ParcelLineChkLabelIds = ParcelLineLabels(ParcelLineChkLabelsIndex)
                            ParcelLineChkLabels = TryCast(ParcelLineChkLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                            styleList.Add(ParcelLineChkLabels.Name)
                        Next
                    End If
                Next
            ElseIf currObject = "Pipe Cross Section" Then

                For Each PipeCrossSectionLabelIds In currDocStyleCol.Styles.LabelStyles.PipeLabelStyles.CrossSectionLabelStyles
                    PipeCrossSectionLabels = TryCast(PipeCrossSectionLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                    styleList.Add(PipeCrossSectionLabels.Name)
                    If PipeCrossSectionLabels.ChildrenCount > 0 Then
                        For PipeCrossSectionChkLabelsIndex = 0 To PipeCrossSectionLabels.ChildrenCount - 1 Step 1
                            PipeCrossSectionChkLabelIds = PipeCrossSectionLabels(PipeCrossSectionChkLabelsIndex)
                            PipeCrossSectionChkLabels = TryCast(PipeCrossSectionChkLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                            styleList.Add(PipeCrossSectionChkLabels.Name)
                        Next
                    End If
                Next
            ElseIf currObject = "Pipe Plan/Profile" Then

                For Each PipePlanProfileLabelIds In currDocStyleCol.Styles.LabelStyles.PipeLabelStyles.PlanProfileLabelStyles
                    PipePlanProfileLabels = TryCast(PipePlanProfileLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                    styleList.Add(PipePlanProfileLabels.Name)
                    If PipePlanProfileLabels.ChildrenCount > 0 Then
                        For PipePlanProfileChkLabelsIndex = 0 To PipePlanProfileLabels.ChildrenCount - 1 Step 1
                            PipePlanProfileChkLabelIds = PipePlanProfileLabels(PipePlanProfileChkLabelsIndex)
                            PipePlanProfileChkLabels = TryCast(PipePlanProfileChkLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                            styleList.Add(PipePlanProfileChkLabels.Name)
                        Next
                    End If
                Next
            ElseIf currObject = "Profile View Depth" Then

                For Each ProfileDepthLabelIds In currDocStyleCol.Styles.LabelStyles.ProfileViewLabelStyles.DepthLabelStyles
                    ProfileDepthLabels = TryCast(ProfileDepthLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                    styleList.Add(ProfileDepthLabels.Name)
                    If ProfileDepthLabels.ChildrenCount > 0 Then
                        For ProfileDepthChkLabelsIndex = 0 To ProfileDepthLabels.ChildrenCount - 1 Step 1
                            ProfileDepthChkLabelIds = ProfileDepthLabels(ProfileDepthChkLabelsIndex)
                            ProfileDepthChkLabels = TryCast(ProfileDepthChkLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                            styleList.Add(ProfileDepthChkLabels.Name)
                        Next
                    End If
                Next
            ElseIf currObject = "Profile View Station/Elevation" Then

                For Each ProfileStationElevationLabelIds In currDocStyleCol.Styles.LabelStyles.ProfileViewLabelStyles.StationElevationLabelStyles
                    ProfileStationElevationLabels = TryCast(ProfileStationElevationLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                    styleList.Add(ProfileStationElevationLabels.Name)
                    If ProfileStationElevationLabels.ChildrenCount > 0 Then
                        For ProfileStationElevationChkLabelsIndex = 0 To ProfileStationElevationLabels.ChildrenCount - 1 Step 1
                            ProfileStationElevationChkLabelIds = ProfileStationElevationLabels(ProfileStationElevationChkLabelsIndex)
                            ProfileStationElevationChkLabels = TryCast(ProfileStationElevationChkLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                            styleList.Add(ProfileStationElevationChkLabels.Name)
                        Next
                    End If
                Next
            ElseIf currObject = "Structure Plan" Or currObject = "Structure Profile" Or currObject = "Structure Section" Then

                ' Structure Plan, Structure Profile and Structure Section all read this one
                ' collection, so the three selections produce the same buttons.
                For Each StructureLabelIds In currDocStyleCol.Styles.LabelStyles.StructureLabelStyles.LabelStyles
                    StructureLabels = TryCast(StructureLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                    styleList.Add(StructureLabels.Name)
                    If StructureLabels.ChildrenCount > 0 Then
                        For StructureChkLabelsIndex = 0 To StructureLabels.ChildrenCount - 1 Step 1
                            StructureChkLabelIds = StructureLabels(StructureChkLabelsIndex)
                            StructureChkLabels = TryCast(StructureChkLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                            styleList.Add(StructureChkLabels.Name)
                        Next
                    End If
                Next
            ElseIf currObject = "Surface Contour" Then

                For Each SurfaceContourLabelIds In currDocStyleCol.Styles.LabelStyles.SurfaceLabelStyles.ContourLabelStyles
                    SurfaceContourLabels = TryCast(SurfaceContourLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                    styleList.Add(SurfaceContourLabels.Name)
                    If SurfaceContourLabels.ChildrenCount > 0 Then
                        For SurfaceContourChkLabelsIndex = 0 To SurfaceContourLabels.ChildrenCount - 1 Step 1
                            SurfaceContourChkLabelIds = SurfaceContourLabels(SurfaceContourChkLabelsIndex)
                            SurfaceContourChkLabels = TryCast(SurfaceContourChkLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                            styleList.Add(SurfaceContourChkLabels.Name)
                        Next
                    End If
                Next
            ElseIf currObject = "Surface Slope" Then

                For Each SurfaceSlopeLabelIds In currDocStyleCol.Styles.LabelStyles.SurfaceLabelStyles.SlopeLabelStyles
                    SurfaceSlopeLabels = TryCast(SurfaceSlopeLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                    styleList.Add(SurfaceSlopeLabels.Name)
                    If SurfaceSlopeLabels.ChildrenCount > 0 Then
                        For SurfaceSlopeChkLabelsIndex = 0 To SurfaceSlopeLabels.ChildrenCount - 1 Step 1
                            SurfaceSlopeChkLabelIds = SurfaceSlopeLabels(SurfaceSlopeChkLabelsIndex)
                            SurfaceSlopeChkLabels = TryCast(SurfaceSlopeChkLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                            styleList.Add(SurfaceSlopeChkLabels.Name)
                        Next
                    End If
                Next
            ElseIf currObject = "Surface Spot Elevation" Then

                For Each SurfaceSpotElevationLabelIds In currDocStyleCol.Styles.LabelStyles.SurfaceLabelStyles.SpotElevationLabelStyles
                    SurfaceSpotElevationLabels = TryCast(SurfaceSpotElevationLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                    styleList.Add(SurfaceSpotElevationLabels.Name)
                    If SurfaceSpotElevationLabels.ChildrenCount > 0 Then
                        For SurfaceSpotElevationChkLabelsIndex = 0 To SurfaceSpotElevationLabels.ChildrenCount - 1 Step 1
                            SurfaceSpotElevationChkLabelIds = SurfaceSpotElevationLabels(SurfaceSpotElevationChkLabelsIndex)
                            SurfaceSpotElevationChkLabels = TryCast(SurfaceSpotElevationChkLabelIds.GetObject(OpenMode.ForRead), LabelStyle)
                            styleList.Add(SurfaceSpotElevationChkLabels.Name)
                        Next
                    End If
                Next
            End If

        End Using

        ' The sort runs over the combined list, so a child style can end up apart from its parent:
        ' parent A with child Z, then parent B, gives A, Z, B, which sorts to A, B, Z.
        If styleList.Count > 0 Then
            'Sort the style names read earlier
            styleList.Sort()

            ' Buttons are added in sorted order; where each one sits inside gbStyles is decided by
            ' ButtonArrayLabelStyle.
            For Each styleName In styleList
                'Add the button to the array
                MyControlArray.AddNewButton(styleName)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Replaces the style buttons for the current currObject and sizes gbStyles to hold them. It is
    ''' called from the combo box handler after currObject has been updated.
    ''' </summary>
    Private Sub ReloadStyles()
        ' With no existing buttons, the old array and the groupbox size are left as they are.
        If MyControlArray.Count > 0 Then
            ' Disposing each control takes it off gbStyles; the array itself is then discarded
            ' rather than emptied.
            For I As Integer = 0 To MyControlArray.Count - 1
                'Remove the button from the array
                MyControlArray(I).Dispose()
            Next

            'Clear and re-initialise MyControlArray
            MyControlArray = New ButtonArrayLabelStyle(gbStyles)

            'reset groupbox size back to default, then reload style buttons
            gbStyles.Size = New System.Drawing.Size(231, 49)
        End If

        ' Runs even when nothing was cleared, so the first call after Load fills the empty array.
        CreateStyleButtons()

        'adjust GB height based on the number of style buttons
        If MyControlArray.Count > 1 Then
            ' Each button after the first adds its height and the gap above it. For 3 buttons the
            ' height is 49 + 23 * 2 + 8 * 2 = 111. With zero or one button the size set earlier is
            ' kept.
            gbStyles.Size = New System.Drawing.Size(231, 49 + (23 * (MyControlArray.Count - 1)) + (8 * (MyControlArray.Count - 1)))
        End If
    End Sub

    ''' <summary>
    ''' Value behind the shared Variable property; writing the field directly skips VariableChanged,
    ''' so a change that should clear the panel must go through Variable.
    ''' </summary>
    Public Shared currDWG As Integer = 0
    ''' <summary>
    ''' Shared event, so one raise reaches the handler of every instance of this panel.
    ''' </summary>
    Public Shared Event VariableChanged(ByVal currDwg As Integer)

    ''' <summary>
    ''' Setting it stores the value and then raises VariableChanged, even when the new value equals
    ''' the old one.
    ''' </summary>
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
    ''' Clears all style buttons and resets gbStyles after a Variable change, but does not call
    ''' CreateStyleButtons, so the panel stays empty until the selection changes. Picking the item
    ''' that is already selected does not raise SelectedIndexChanged, so a different item must be
    ''' chosen to refill it.
    ''' </summary>
    Private Sub varChange(ByVal newDwg As Integer) Handles Me.VariableChanged
        ' Refreshes currObject from this instance's combo box, since the shared field may hold
        ' another instance's choice.
        currObject = cbxLabelTypeSelector.Text

        ' Same clearing steps as ReloadStyles; a change to the reset size must be made in both
        ' places.
        If MyControlArray.Count > 0 Then
            For I As Integer = 0 To MyControlArray.Count - 1
                'Remove the button from the array
                MyControlArray(I).Dispose()
            Next

            'Clear and re-initialise MyControlArray
            MyControlArray = New ButtonArrayLabelStyle(gbStyles)

            'reset groupbox size back to default
            gbStyles.Size = New System.Drawing.Size(231, 49)
        End If
    End Sub
End Class
