Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

''' <summary>
''' The answers follow what the editor's prompts accept: a hex handle from HandleOf picks an object,
''' an empty answer takes a keyword default, and "Esc" cancels a prompt.
''' </summary>
Public Class LabelStyleTests

    ''' <summary>
    ''' Database.Read takes a fourth field as the parent, so Bold is a child of Radius and each Dup
    ''' is a child of its Note style. IdsOf with a kind keeps only parentless styles, so children
    ''' stay out of the top-level collections. Lot 1 has no area labels, because both
    ''' ParcelAreaLabel lines name Lot 2.
    ''' </summary>
    Private Shared ReadOnly Drawing As String() = {
        "GeneralCurveLabelStyle | Radius", "GeneralCurveLabelStyle | Bold | | Radius",
        "GeneralLineLabelStyle | Bearing", "GeneralLineLabelStyle | Length",
        "GeneralNoteLabelStyle | Note A", "GeneralNoteLabelStyle | Dup | | Note A",
        "GeneralNoteLabelStyle | Note B", "GeneralNoteLabelStyle | Dup | | Note B",
        "ParcelAreaLabelStyle | Area", "ParcelAreaLabelStyle | Area Big",
        "ParcelCurveLabelStyle | Parcel Curve", "ParcelLineLabelStyle | Parcel Line",
        "PipePlanProfileLabelStyle | Pipe Name", "PipePlanProfileLabelStyle | Pipe Size",
        "SurfaceContourLabelStyle | Contour", "SurfaceContourLabelStyle | Contour Bold",
        "SurfaceSpotElevationLabelStyle | Spot",
        "Site | Site 1", "Parcel | Lot 1 | | Site 1", "Parcel | Lot 2 | | Site 1",
        "ParcelAreaLabel | Lot 2 Area A | Area | Lot 2", "ParcelAreaLabel | Lot 2 Area B | Area | Lot 2",
        "GeneralSegmentLabel | Segment 1 | Radius, Bearing", "GeneralSegmentLabel | Segment 2 | Radius, Bearing",
        "NoteLabel | Note 1 | Note A",
        "PipeLabel | Plan 1 | Pipe Name", "PipeProfileLabel | Profile 1 | Pipe Name",
        "SurfaceContourLabelGroup | Contours 1 | Contour, Contour, Contour",
        "SurfaceContourLabelGroup | Contours 2 | Contour, Contour, Contour"}

    <Fact>
    Public Sub StyleButtonStylesEachPickedLabelUntilEsc()
        Dim doc = OpenDrawing(Drawing)
        Application.SetSystemVariable("SelectionPreview", 1)
        Using palette = OpenPalette()
            Dim panel = PanelOf(Of SetLabelStyleTP)(palette)
            ' Bold can be reached only as a child of Radius, because the top-level curve
            ' collection holds Radius alone.
            Dim button = StyleButtons(panel).Single(Function(b) b.Text = "Bold")

            ' Note 1 is a NoteLabel, so it is rejected with the curve label message and the prompt
            ' repeats. Segment 1 then takes Bold in its curve slot, and Esc ends the loop, which
            ' makes three prompts in all.
            Dim shown = Answer(AddressOf button.PerformClick, HandleOf(doc, "Note 1"), HandleOf(doc, "Segment 1"), "Esc")

            Assert.Contains("Selected object is not a curve label... ", shown)
            Assert.Equal("Bold, Bearing", StylesOf(doc, "Segment 1"))
            Assert.Equal({2, 2, 2}, PreviewAtPrompts.Cast(Of Integer)())
            Assert.Equal(1, Application.GetSystemVariable("SelectionPreview"))
        End Using
        Application.SetSystemVariable("SelectionPreview", 3)
    End Sub

    <Fact>
    Public Sub CurveAndLineTypesSetOnlyTheirOwnIdOfASegmentLabel()
        Dim doc = OpenDrawing(Drawing)
        ' Listing prints the ids in StyleKeys order, so a segment label's first name is its curve
        ' style and its second is its line style. Line with Length therefore changes only the
        ' second, giving "Radius, Length".
        Answer(Sub() GeneralControls.SetLabelStyle(Nothing, "Line", "Length"), HandleOf(doc, "Segment 1"), "Esc")
        Answer(Sub() GeneralControls.SetLabelStyle(Nothing, "Parcel Curve", "Parcel Curve"), HandleOf(doc, "Segment 2"), "Esc")
        Answer(Sub() GeneralControls.SetLabelStyle(Nothing, "Parcel Line", "Parcel Line"), HandleOf(doc, "Segment 2"), "Esc")

        Assert.Equal("Radius, Length", StylesOf(doc, "Segment 1"))
        Assert.Equal("Parcel Curve, Parcel Line", StylesOf(doc, "Segment 2"))
    End Sub

    <Fact>
    Public Sub PipePlanAndProfileLabelsBothTakeTheStyle()
        Dim doc = OpenDrawing(Drawing)
        Answer(Sub() GeneralControls.SetLabelStyle(Nothing, "Pipe Plan/Profile", "Pipe Size"), HandleOf(doc, "Plan 1"), HandleOf(doc, "Profile 1"), "Esc")

        Assert.Equal("Pipe Size", StylesOf(doc, "Plan 1"))
        Assert.Equal("Pipe Size", StylesOf(doc, "Profile 1"))
    End Sub

    <Fact>
    Public Sub ContourKeywordChoosesWhichStyleIdIsSet()
        Dim doc = OpenDrawing(Drawing)
        ' Contours 1 is picked twice. The answer "i" chooses a keyword by its capitals, and Enter
        ' takes the default, so two different ids become Contour Bold and one stays Contour. The
        ' first Esc answers the keyword prompt for Contours 2, which leaves all three of its ids
        ' unchanged, and the second Esc ends picking.
        Dim shown = Answer(Sub() GeneralControls.SetLabelStyle(Nothing, "Surface Contour", "Contour Bold"),
                           HandleOf(doc, "Contours 1"), "i", HandleOf(doc, "Contours 1"), "", HandleOf(doc, "Contours 2"), "Esc", "Esc")

        Assert.Contains("Set Contour Label to Modify", shown)
        Assert.Equal("Contour Bold, Contour Bold, Contour", StylesOf(doc, "Contours 1"))
        Assert.Equal("Contour, Contour, Contour", StylesOf(doc, "Contours 2"))
    End Sub

    <Fact>
    Public Sub ChildStyleIsFoundThroughItsParentAndTheLastOfTwoNamesWins()
        Dim doc = OpenDrawing(Drawing)
        ' Named in Database.Read returns the last object with a name, so Dup resolves to the child
        ' of Note B. The second GetEntity only fetches Note 1's id for the check below.
        Answer(Sub() GeneralControls.SetLabelStyle(Nothing, "Note", "Dup"), HandleOf(doc, "Note 1"), "Esc")

        Dim noteId As ObjectId = Nothing
        Answer(Sub() noteId = doc.Editor.GetEntity(New PromptEntityOptions("")).ObjectId, HandleOf(doc, "Note 1"))
        Using tr = doc.Database.TransactionManager.StartTransaction()
            ' Note B is the last top-level note style because both Dup lines are children, and its
            ' child 0 is the second Dup.
            Dim noteB As LabelStyle = CivilApplication.ActiveDocument.Styles.LabelStyles.GeneralNoteLabelStyles.Last().GetObject(OpenMode.ForRead)
            Dim note As NoteLabel = noteId.GetObject(OpenMode.ForRead)
            Assert.Equal(noteB(0), note.StyleId)
        End Using
    End Sub

    <Fact>
    Public Sub ParcelWithoutAreaLabelsIsReportedAndAskedAgain()
        Dim doc = OpenDrawing(Drawing)
        ' Lot 1 has no area labels and is reported; Lot 2 then has both of its labels styled, and
        ' Esc answers the third prompt.
        Dim shown = Answer(Sub() GeneralControls.SetLabelStyle(Nothing, "Parcel Area", "Area Big"), HandleOf(doc, "Lot 1"), HandleOf(doc, "Lot 2"), "Esc")

        Assert.Contains("Selected parcel does not have any parcel area labels... ", shown)
        Assert.Equal(3, PreviewAtPrompts.Count)
        Assert.Equal("Area Big", StylesOf(doc, "Lot 2 Area A"))
        Assert.Equal("Area Big", StylesOf(doc, "Lot 2 Area B"))
    End Sub

    <Fact>
    Public Sub EscRestoresSelectionPreviewForSpotElevationToo()
        OpenDrawing(Drawing)
        Application.SetSystemVariable("SelectionPreview", 0)
        ' Esc at the very first prompt ends the command, and SelectionPreview must still read 0
        ' afterwards.
        Answer(Sub() GeneralControls.SetLabelStyle(Nothing, "Surface Spot Elevation", "Spot"), "Esc")

        Assert.Equal(0, Application.GetSystemVariable("SelectionPreview"))
        Application.SetSystemVariable("SelectionPreview", 3)
    End Sub

End Class
