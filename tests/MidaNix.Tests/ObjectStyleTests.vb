Imports Autodesk.AutoCAD.ApplicationServices

''' <summary>
''' Tests for styling objects through the Object Styles panel, the pick prompt, the list dialog and
''' by name. Every object in the shared drawing starts on its kind's second style, so seeing the
''' first style afterwards proves a change.
''' </summary>
Public Class ObjectStyleTests

    ''' <summary>Two styles and two objects of each kind, each object under a parent of its own.</summary>
    Private Shared ReadOnly Drawing As String() = {
        "AlignmentStyle | A1", "AlignmentStyle | A2", "FeatureLineStyle | F1", "FeatureLineStyle | F2",
        "ParcelStyle | PA1", "ParcelStyle | PA2", "PipeStyle | P1", "PipeStyle | P2",
        "ProfileStyle | PR1", "ProfileStyle | PR2", "ProfileViewStyle | PV1", "ProfileViewStyle | PV2",
        "SectionStyle | S1", "SectionStyle | S2", "SectionViewStyle | SV1", "SectionViewStyle | SV2",
        "StructureStyle | ST1", "StructureStyle | ST2", "SurfaceStyle | SU1", "SurfaceStyle | SU2",
        "Site | Site 1", "Site | Site 2", "Network | Net 1", "Network | Net 2",
        "Alignment | Align 1 | A2", "Alignment | Align 2 | A2",
        "SampleLineGroup | Group 1 | | Align 1", "SampleLineGroup | Group 2 | | Align 2",
        "SampleLine | Line 1 | | Group 1", "SampleLine | Line 2 | | Group 2",
        "FeatureLine | Feature 1 | F2 | Site 1", "FeatureLine | Feature 2 | F2 | Site 2",
        "Parcel | Parcel 1 | PA2 | Site 1", "Parcel | Parcel 2 | PA2 | Site 2",
        "Pipe | Pipe 1 | P2 | Net 1", "Pipe | Pipe 2 | P2 | Net 2",
        "Profile | Profile 1 | PR2 | Align 1", "Profile | Profile 2 | PR2 | Align 2",
        "ProfileView | View 1 | PV2 | Align 1", "ProfileView | View 2 | PV2 | Align 2",
        "Section | Section 1 | S2 | Line 1", "Section | Section 2 | S2 | Line 2",
        "SectionView | Section View 1 | SV2 | Line 2", "SectionView | Section View 2 | SV2 | Line 1",
        "Structure | Structure 1 | ST2 | Net 1", "Structure | Structure 2 | ST2 | Net 2",
        "TinSurface | Surface 1 | SU2", "TinSurface | Surface 2 | SU2"}

    ''' <summary>Each kind: its type, the word in messages, its first object's name and first style.</summary>
    Private Shared ReadOnly Kinds As String()() = {
        New String() {"Alignments", "alignment", "Align", "A1"},
        New String() {"Feature Lines", "feature line", "Feature", "F1"},
        New String() {"Parcels", "parcel", "Parcel", "PA1"},
        New String() {"Pipes", "pipe", "Pipe", "P1"},
        New String() {"Profiles", "profile", "Profile", "PR1"},
        New String() {"Profile Views", "profile view", "View", "PV1"},
        New String() {"Sections", "section", "Section", "S1"},
        New String() {"Section Views", "section view", "Section View", "SV1"},
        New String() {"Structures", "structure", "Structure", "ST1"},
        New String() {"Surfaces", "surface", "Surface", "SU1"}}

    <Fact>
    Public Sub StyleButtonStylesEachPickedObjectUntilEsc()
        ' Each object line reads "Kind | Name | Style | Parent", so Profile 1 and Profile 2 both
        ' start on PR2. Sample line groups and sample lines have an empty style column and serve
        ' only as parents.
        Dim doc = OpenDrawing(Drawing)
        Using palette = OpenPalette()
            Dim panel = PanelOf(Of SetObjectStyleTP)(palette)
            panel.cbxObjectTypeSelector.Text = "Profiles"
            ' Button text is the style name. Single fails if PR1 is missing from the panel or
            ' appears twice.
            Dim button = StyleButtons(panel).Single(Function(b) b.Text = "PR1")

            ' Each prompt reads one answer line: Profile 2 is picked, then Profile 1, then Esc
            ' ends the loop. Picking out of drawing order shows that the command follows the
            ' picks, not the listing.
            Dim shown = Answer(AddressOf button.PerformClick, HandleOf(doc, "Profile 2"), HandleOf(doc, "Profile 1"), "Esc")

            Assert.Equal("PR1", StylesOf(doc, "Profile 1"))
            Assert.Equal("PR1", StylesOf(doc, "Profile 2"))
            ' The trailing " ... " belongs to the message, so the expected string keeps it
            ' exactly.
            Assert.Contains("Selected profile Profile 1 style changed to PR1 ... ", shown)
            ' Three ReadLine calls mean two picks and the Esc. The prompt came back after each
            ' styled object, and no prompt came after Esc.
            Assert.Equal(3, PreviewAtPrompts.Count)
        End Using
    End Sub

    <Fact>
    Public Sub PickingWorksForEveryKind()
        Dim doc = OpenDrawing(Drawing)
        For Each kind In Kinds
            ' The columns used are kind(0) for the selector type, kind(2) plus " 1" for the picked
            ' object and kind(3) for the target style. For Pipes, the handle of "Pipe 1" is
            ' answered and P1 is expected.
            Dim shown = Answer(Sub() GeneralControls.SetObjectStyle(Nothing, kind(0), kind(3)), HandleOf(doc, kind(2) & " 1"), "Esc")
            Assert.Equal(kind(3), StylesOf(doc, kind(2) & " 1"))
            ' The second object of the kind must keep its starting style. This shows that only the
            ' picked handle was changed, not every object of that kind.
            Assert.NotEqual(kind(3), StylesOf(doc, kind(2) & " 2"))
            Assert.Contains("Selected " & kind(1) & " " & kind(2) & " 1 style changed to " & kind(3), shown)
        Next
    End Sub

    <Fact>
    Public Sub OtherKindIsRejectedAndEscRestoresSelectionPreviewKeepingEarlierPicks()
        Dim doc = OpenDrawing(Drawing)
        ' SelectionPreview starts at 1 so that the restore can be told apart from the value used
        ' while prompting.
        Application.SetSystemVariable("SelectionPreview", 1)

        ' Structure 1 is picked while Pipes is chosen and should be refused. Pipe 1 is then picked
        ' and Esc ends the command, so three prompts are read.
        Dim shown = Answer(Sub() GeneralControls.SetObjectStyle(Nothing, "Pipes", "P1"), HandleOf(doc, "Structure 1"), HandleOf(doc, "Pipe 1"), "Esc")

        Assert.Contains("Selected object is not a pipe... ", shown)
        ' The refused structure keeps ST2, and the pipe picked afterwards is still styled.
        Assert.Equal("ST2", StylesOf(doc, "Structure 1"))
        Assert.Equal("P1", StylesOf(doc, "Pipe 1"))
        ' Each of the three prompts, including the one answered with Esc, saw SelectionPreview at
        ' 2.
        Assert.Equal({2, 2, 2}, PreviewAtPrompts.Cast(Of Integer)())
        Assert.Equal(1, Application.GetSystemVariable("SelectionPreview"))
        ' This puts the variable back to 3, the value the list test expects to find after its run.
        Application.SetSystemVariable("SelectionPreview", 3)
    End Sub

    ''' <summary>Runs the style button with list selection on; list acts on the list dialog.</summary>
    Private Shared Function StyleFromList(ByVal doc As Document, ByVal type As String, ByVal style As String, ByVal list As Action(Of Form)) As String
        ' Checking chbxSelectMultiple makes the button open the ObjectSelection dialog. The dialog
        ' handler is registered before the click, so it runs from the Idle loop while the dialog
        ' is showing. The single empty answer covers the one prompt read.
        Using palette = OpenPalette()
            Dim panel = PanelOf(Of SetObjectStyleTP)(palette)
            CType(panel.Controls.Find("chbxSelectMultiple", True).Single(), CheckBox).Checked = True
            panel.cbxObjectTypeSelector.Text = type
            Dim button = StyleButtons(panel).Single(Function(b) b.Text = style)
            WhenShown(Function(f) TypeOf f Is ObjectSelection, list)
            Try
                Return Answer(AddressOf button.PerformClick, "")
            Finally
                ' The shared SelectMultiple flag is cleared even if the click throws, so later
                ' tests prompt for picks instead of opening the list.
                SetObjectStyleTP.SelectMultiple = False
            End Try
        End Using
    End Function

    Private Shared Function Items(ByVal list As Form) As CheckedListBox
        ' Single throws if the dialog has no clbObjects list or has more than one.
        Return CType(list.Controls.Find("clbObjects", True).Single(), CheckedListBox)
    End Function

    Private Shared Sub Click(ByVal list As Form, ByVal name As String)
        Dim toolbar = CType(list.Controls.Find("Toolbar", True).Single(), ToolStrip)
        ' A toolbar item of that name is preferred. Otherwise a Button found anywhere in the form
        ' is clicked, so one helper serves both toolbar items and dialog buttons.
        If toolbar.Items.ContainsKey(name) Then toolbar.Items(name).PerformClick() Else CType(list.Controls.Find(name, True).Single(), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub ListStylesEveryCheckedObjectAndEnds()
        Dim doc = OpenDrawing(Drawing)
        ' The -1 and Nothing starting values make the asserts fail if the handler never ran.
        Dim listed As String() = Nothing, sorted As String() = Nothing, checkedAfterClear As Integer = -1, checkedAfterInvert As String() = Nothing
        Dim shown = StyleFromList(doc, "Section Views", "SV1",
            Sub(list)
                ' Captured before sorting. The expected order is Section View 2 then Section View
                ' 1, so the sort has something to change.
                listed = Items(list).Items.Cast(Of String)().ToArray()
                Click(list, "btnSrt")
                sorted = Items(list).Items.Cast(Of String)().ToArray()
                Click(list, "btnSelAll")
                ' Checking all and then none must leave zero checked.
                Click(list, "btnSelNon")
                checkedAfterClear = Items(list).CheckedItems.Count
                ' After the sort, item 0 is Section View 1. Checking it and then inverting should
                ' leave only Section View 2 checked.
                Items(list).SetItemChecked(0, True)
                Click(list, "btnInv")
                checkedAfterInvert = Items(list).CheckedItems.Cast(Of String)().ToArray()
                ' Item 0 is checked again so that both views are checked when OK is pressed. Both
                ' are therefore styled SV1, having started on SV2.
                Items(list).SetItemChecked(0, True)
                Click(list, "OK_Button")
            End Sub)

        Assert.Equal({"Section View 2", "Section View 1"}, listed)
        Assert.Equal({"Section View 1", "Section View 2"}, sorted)
        Assert.Equal(0, checkedAfterClear)
        Assert.Equal({"Section View 2"}, checkedAfterInvert)
        Assert.Equal("SV1", StylesOf(doc, "Section View 1"))
        Assert.Equal("SV1", StylesOf(doc, "Section View 2"))
        ' Only the empty answer was read, so the list path asks no pick prompts.
        Assert.Equal(1, PreviewAtPrompts.Count)
        Assert.Equal(3, Application.GetSystemVariable("SelectionPreview"))
    End Sub

    <Fact>
    Public Sub CancelInTheListStylesNothing()
        Dim doc = OpenDrawing(Drawing)
        ' Cancel after checking all must discard the checks, so both structures stay on ST2.
        StyleFromList(doc, "Structures", "ST1",
            Sub(list)
                Click(list, "btnSelAll")
                Click(list, "Cancel_Button")
            End Sub)

        Assert.Equal("ST2", StylesOf(doc, "Structure 1"))
        Assert.Equal("ST2", StylesOf(doc, "Structure 2"))
        Assert.Equal(1, PreviewAtPrompts.Count)
    End Sub

    <Fact>
    Public Sub ListOfAKindTheDrawingLacksSaysSoAndCloses()
        ' The drawing holds a pipe style but no pipes, so the list has nothing to show.
        Dim doc = OpenDrawing("PipeStyle | P1")
        Dim message As String = Nothing
        WhenShown(Function(f) f.GetType().Name = "MessageBoxForm",
            Sub(box)
                ' Every non-public string field of the box is joined together. The message can
                ' then be searched without knowing which field holds it.
                message = String.Join(" ", box.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Select(Function(f) TryCast(f.GetValue(box), String)))
                box.Close()
            End Sub)
        ' The list handler fails the test if the ObjectSelection dialog is ever shown.
        Dim shown = StyleFromList(doc, "Pipes", "P1", Sub(list) Assert.True(False, "the list stays open"))

        Assert.Contains("Drawing does not contain any Pipes... Exiting Command", message)
        Assert.Empty(System.Windows.Forms.Application.OpenForms.OfType(Of ObjectSelection)())
    End Sub

    <Fact>
    Public Sub ApplyingByNameStylesTheNamedObjectOfEveryKind()
        Dim doc = OpenDrawing(Drawing)
        For Each kind In Kinds
            ' Styling by name needs no answers, so the input holds only an empty line.
            Dim shown = Answer(Sub() GeneralControls.oldApplyObjectStyle(kind(0), kind(2) & " 1", kind(3)))
            Assert.Equal(kind(3), StylesOf(doc, kind(2) & " 1"))
            Assert.NotEqual(kind(3), StylesOf(doc, kind(2) & " 2"))
            Assert.Contains("Selected " & kind(1) & " " & kind(2) & " 1 style changed to " & kind(3) & " ... ", shown)
        Next
    End Sub

End Class
