Imports Autodesk.AutoCAD.ApplicationServices

''' <summary>
''' Tests the palette set opened by the command, the content of both panels, and how they respond to
''' another drawing.
''' </summary>
Public Class PanelTests

    ''' <summary>
    ''' The alignment styles are deliberately unsorted. Arc Length names Radius as its parent, and
    ''' the drawing has no surface or note label styles.
    ''' </summary>
    Private Shared ReadOnly Drawing As String() = {
        "AlignmentStyle | Proposed", "AlignmentStyle | Basic", "AlignmentStyle | Layout",
        "FeatureLineStyle | Grading", "ProfileStyle | Existing",
        "GeneralCurveLabelStyle | Radius", "GeneralCurveLabelStyle | Bearing",
        "GeneralCurveLabelStyle | Arc Length | | Radius",
        "GeneralLineLabelStyle | Length",
        "Alignment | Main | Basic"}

    <Fact>
    Public Sub CommandOpensOnePaletteSetWithBothPanels()
        OpenDrawing(Drawing)
        Using palette = OpenPalette()
            Assert.True(palette.Visible)
            Assert.NotNull(PanelOf(Of SetObjectStyleTP)(palette))
            Assert.NotNull(PanelOf(Of SetLabelStyleTP)(palette))
            ' Each name must find one control whose text equals that name, in the order given.
            Assert.Equal({"Object Styles", "Label Styles"}, palette.Controls.Find("Object Styles", True).Concat(palette.Controls.Find("Label Styles", True)).Select(Function(p) p.Text))
        End Using
    End Sub

    <Fact>
    Public Sub ObjectPanelListsSortedTypesAndTheSelectedTypesStyles()
        OpenDrawing(Drawing)
        Using palette = OpenPalette()
            Dim panel = PanelOf(Of SetObjectStyleTP)(palette)
            Dim types = panel.cbxObjectTypeSelector.Items.Cast(Of String)().ToArray()
            ' The items are compared with a sorted copy of themselves, so any out-of-order type
            ' fails.
            Assert.Equal(types.OrderBy(Function(t) t).ToArray(), types)
            Assert.Equal("Alignments", panel.cbxObjectTypeSelector.Text)
            Dim buttons = StyleButtons(panel)
            ' Buttons are expected in name order and stacked downwards in that order.
            Assert.Equal({"Basic", "Layout", "Proposed"}, buttons.Select(Function(b) b.Text))
            Assert.True(buttons(0).Top < buttons(1).Top AndAlso buttons(1).Top < buttons(2).Top)
            ' For three buttons the group height must be 49 + 2 × (23 + 8) = 111, that is, 31 for
            ' each button after the first.
            Assert.Equal(49 + (23 + 8) * 2, panel.Controls.Find("gbStyles", True).Single().Height)

            panel.cbxObjectTypeSelector.Text = "Feature Lines"
            Assert.Equal({"Grading"}, StyleButtons(panel).Select(Function(b) b.Text))
            panel.cbxObjectTypeSelector.Text = "Surfaces"
            ' The drawing has no surface styles, so the group is left with no buttons.
            Assert.Empty(StyleButtons(panel))
        End Using
    End Sub

    <Fact>
    Public Sub LabelPanelListsSortedStylesWithTheirChildren()
        OpenDrawing(Drawing)
        Using palette = OpenPalette()
            Dim panel = PanelOf(Of SetLabelStyleTP)(palette)
            Dim types = panel.cbxLabelTypeSelector.Items.Cast(Of String)().ToArray()
            Assert.Equal(types.OrderBy(Function(t) t).ToArray(), types)
            Assert.Equal("Curve", panel.cbxLabelTypeSelector.Text)
            ' Arc Length, a child of Radius, still gets its own button and sorts ahead of its
            ' parent.
            Assert.Equal({"Arc Length", "Bearing", "Radius"}, StyleButtons(panel).Select(Function(b) b.Text))

            panel.cbxLabelTypeSelector.Text = "Line"
            Assert.Equal({"Length"}, StyleButtons(panel).Select(Function(b) b.Text))
            panel.cbxLabelTypeSelector.Text = "Note"
            Assert.Empty(StyleButtons(panel))
        End Using
    End Sub

    <Fact>
    Public Sub ActivatingAnotherDrawingClearsBothPanels()
        Dim first = OpenDrawing(Drawing)
        Using palette = OpenPalette()
            Dim objectPanel = PanelOf(Of SetObjectStyleTP)(palette)
            Dim labelPanel = PanelOf(Of SetLabelStyleTP)(palette)
            Assert.NotEmpty(StyleButtons(objectPanel))
            Assert.NotEmpty(StyleButtons(labelPanel))

            ' Opening a second drawing makes it active. Both panels must drop the first drawing's
            ' buttons, and the label panel's Variable must match the new active document's hash
            ' code.
            OpenDrawing(Drawing)
            Assert.Empty(StyleButtons(objectPanel))
            Assert.Empty(StyleButtons(labelPanel))
            Assert.Equal(Application.DocumentManager.MdiActiveDocument.GetHashCode(), SetLabelStyleTP.Variable)
        End Using
    End Sub

End Class
