' Shows a dialog that lists the names of every Civil 3D object in the active drawing of one
' category, lets the user check some of them, and on OK turns the checked names back into object
' ids. The category string comes from the shared SetObjectStyleTP.currObject, so the caller must
' set it before the form loads. Load and OK walk the same containment path for each category, from
' the document through sites, pipe networks, alignments, sample line groups and sample lines. The
' list holds only names, so OK finds ids again by comparing names and appends them to the shared
' GeneralControls.SelObjIdColl. DialogResult tells the caller whether to use that collection.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.ApplicationServices

Public Class ObjectSelection

    ''' <summary>
    ''' Fills clbObjects inside a transaction, because ObjectId.GetObject opens objects through the
    ''' database's top transaction and needs one to be active. Every object is opened ForRead, so
    ''' nothing is changed and Commit only ends the transaction.
    ''' </summary>
    Private Sub ObjectSelection_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The category is copied here and used for the empty-list message and the form captions
        ' set after the lookup.
        Dim tObjectName As String = SetObjectStyleTP.currObject
        Dim Db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        ' The CivilDocument supplies the top-level id collections for alignments, sites, pipe
        ' networks and surfaces; every other category is reached by walking down from one of
        ' these.
        Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
        Using acTrans As Transaction = Db.TransactionManager.StartTransaction()

            ' The category is matched by exact string comparison against the ten literals below. A
            ' value that matches none of them adds nothing, so the form shows the "does not
            ' contain any" message and closes as if the drawing were empty.
            If SetObjectStyleTP.currObject = "Alignments" Then
                Dim alignmentIds As ObjectIdCollection = civDoc.GetAlignmentIds
                For Each objId In alignmentIds
                    Dim ent = TryCast(objId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment)
                    ' Only the display name is stored, not the id. Two objects with the same name
                    ' therefore show as two identical rows, and the OK handler cannot tell them
                    ' apart.
                    clbObjects.Items.Add(ent.Name)
                Next
            ElseIf SetObjectStyleTP.currObject = "Feature Lines" Then
                ' Feature lines are listed only through sites, so each one is found by visiting
                ' every site and then that site's feature line ids.
                Dim siteIds As ObjectIdCollection = civDoc.GetSiteIds
                For Each itm In siteIds
                    Dim site = TryCast(itm.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Site)
                    Dim fLineIds As ObjectIdCollection = site.GetFeatureLineIds
                    For Each objId In fLineIds
                        Dim ent = TryCast(objId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.FeatureLine)
                        clbObjects.Items.Add(ent.Name)
                    Next
                Next
            ElseIf SetObjectStyleTP.currObject = "Parcels" Then
                ' Parcels are reached the same way as feature lines, by visiting each site
                ' returned by GetSiteIds and then its parcels.
                Dim siteIds As ObjectIdCollection = civDoc.GetSiteIds
                For Each itm In siteIds
                    Dim site = TryCast(itm.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Site)
                    Dim parcelIDs As ObjectIdCollection = site.GetParcelIds
                    For Each objId In parcelIDs
                        Dim ent = TryCast(objId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Parcel)
                        clbObjects.Items.Add(ent.Name)
                    Next
                Next
            ElseIf SetObjectStyleTP.currObject = "Pipes" Then
                ' Pipes live under pipe networks, so each network is opened first and its pipe ids
                ' are walked. Structures use the same two-level path further down.
                Dim pipeNetIds As ObjectIdCollection = civDoc.GetPipeNetworkIds
                For Each itm In pipeNetIds
                    Dim network = TryCast(itm.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Network)
                    Dim pipeIDs As ObjectIdCollection = network.GetPipeIds
                    For Each objId In pipeIDs
                        Dim ent = TryCast(objId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Pipe)
                        clbObjects.Items.Add(ent.Name)
                    Next
                Next
            ElseIf SetObjectStyleTP.currObject = "Profiles" Then
                ' Profiles, profile views, sections and section views all hang off alignments, so
                ' these branches start from GetAlignmentIds.
                Dim alignmentIds As ObjectIdCollection = civDoc.GetAlignmentIds
                For Each itm In alignmentIds
                    Dim alignment = TryCast(itm.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment)
                    Dim profileIDs As ObjectIdCollection = alignment.GetProfileIds
                    For Each objId In profileIDs
                        Dim ent = TryCast(objId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Profile)
                        clbObjects.Items.Add(ent.Name)
                    Next
                Next
            ElseIf SetObjectStyleTP.currObject = "Profile Views" Then
                Dim alignmentIds As ObjectIdCollection = civDoc.GetAlignmentIds
                For Each itm In alignmentIds
                    Dim alignment = TryCast(itm.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment)
                    Dim prvwIDs As ObjectIdCollection = alignment.GetProfileViewIds
                    For Each objId In prvwIDs
                        Dim ent = TryCast(objId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.ProfileView)
                        clbObjects.Items.Add(ent.Name)
                    Next
                Next
            ElseIf SetObjectStyleTP.currObject = "Sections" Then
                ' Sections sit four levels below the document: alignment, then sample line group,
                ' then sample line, then section. A drawing with alignments but no sample lines
                ' yields an empty list here.
                Dim alignmentIds As ObjectIdCollection = civDoc.GetAlignmentIds
                For Each itm In alignmentIds
                    Dim alignment = TryCast(itm.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment)
                    Dim sGroupIds As ObjectIdCollection = alignment.GetSampleLineGroupIds
                    For Each objId In sGroupIds
                        Dim ent = TryCast(objId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.SampleLineGroup)
                        For Each itm1 In ent.GetSampleLineIds
                            Dim ent1 = TryCast(itm1.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.SampleLine)
                            For Each itm2 In ent1.GetSectionIds
                                Dim ent2 = TryCast(itm2.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Section)
                                clbObjects.Items.Add(ent2.Name)
                            Next
                        Next
                    Next
                Next
            ElseIf SetObjectStyleTP.currObject = "Section Views" Then
                ' Section views follow the same four-level path as sections but take
                ' GetSectionViewIds from each sample line.
                Dim alignmentIds As ObjectIdCollection = civDoc.GetAlignmentIds
                For Each itm In alignmentIds
                    Dim alignment = TryCast(itm.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment)
                    Dim sGroupIds As ObjectIdCollection = alignment.GetSampleLineGroupIds
                    For Each objId In sGroupIds
                        Dim ent = TryCast(objId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.SampleLineGroup)
                        For Each itm1 In ent.GetSampleLineIds
                            Dim ent1 = TryCast(itm1.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.SampleLine)
                            For Each itm2 In ent1.GetSectionViewIds
                                Dim ent2 = TryCast(itm2.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.SectionView)
                                clbObjects.Items.Add(ent2.Name)
                            Next
                        Next
                    Next
                Next
            ElseIf SetObjectStyleTP.currObject = "Structures" Then
                Dim pipeNetIds As ObjectIdCollection = civDoc.GetPipeNetworkIds
                For Each itm In pipeNetIds
                    Dim network = TryCast(itm.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Network)
                    Dim structIDs As ObjectIdCollection = network.GetStructureIds
                    For Each objId In structIDs
                        Dim ent = TryCast(objId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Structure)
                        clbObjects.Items.Add(ent.Name)
                    Next
                Next
            ElseIf SetObjectStyleTP.currObject = "Surfaces" Then
                ' Surfaces come straight from the document, with no parent collection to walk,
                ' like alignments.
                Dim srfcIds As ObjectIdCollection = civDoc.GetSurfaceIds
                For Each objId In srfcIds
                    Dim ent = TryCast(objId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
                    clbObjects.Items.Add(ent.Name)
                Next
            End If
            ' Commit comes before the empty check, so the transaction is finished before the form
            ' may close below. Leaving the Using block disposes it either way.
            acTrans.Commit()
            ' With no names found, the user is told and the form closes at once. Exit Sub skips
            ' the caption updates, which are not needed when the form will not be shown.
            If clbObjects.Items.Count = 0 Then
                MsgBox("Drawing does not contain any " & tObjectName & "... Exiting Command")
                Me.Close()
                Exit Sub
            End If
            ' The captions use the category text, for example "Please select Parcels to be
            ' modified... " when currObject is "Parcels".
            Me.Text = "Please select " & tObjectName & " to be modified... "
            GroupBox1.Text = "List of " & tObjectName
        End Using

    End Sub

    ''' <summary>
    ''' Repeats the Load traversal for the same category. For each object it compares the object's
    ''' Name with every checked string and appends the object's id to GeneralControls.SelObjIdColl
    ''' on a match. Nothing here clears that collection first, so ids it already held stay in it.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        Dim myDb As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
        Using acTrans As Transaction = myDb.TransactionManager.StartTransaction()
            If SetObjectStyleTP.currObject = "Alignments" Then
                Dim alignmentIds As ObjectIdCollection = civDoc.GetAlignmentIds
                ' Worked example: with alignments "A", "B" and "C" and the rows "A" and "C"
                ' checked, the outer loop visits all three. The inner loop adds the ids of A and
                ' C, in the order the document returns them, not the order of the list.
                For Each itm In alignmentIds
                    Dim alignment = TryCast(itm.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment)
                    For Each cItem As String In clbObjects.CheckedItems
                        ' Matching is by name alone, so every object in this category whose name
                        ' equals a checked row is added. If two alignments share a checked name,
                        ' both ids go into the collection.
                        If alignment.Name = cItem Then GeneralControls.SelObjIdColl.Add(itm)
                    Next
                Next
            ElseIf SetObjectStyleTP.currObject = "Feature Lines" Then
                Dim siteIds As ObjectIdCollection = civDoc.GetSiteIds
                ' The id added is itm2, the feature line's own id, not the site's id in itm1, so
                ' the caller receives feature line ids only.
                For Each itm1 In siteIds
                    Dim site = TryCast(itm1.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Site)
                    Dim fLineIds As ObjectIdCollection = site.GetFeatureLineIds
                    For Each itm2 In fLineIds
                        Dim fLine = TryCast(itm2.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.FeatureLine)
                        For Each cItem As String In clbObjects.CheckedItems
                            If fLine.Name = cItem Then GeneralControls.SelObjIdColl.Add(itm2)
                        Next
                    Next
                Next
            ElseIf SetObjectStyleTP.currObject = "Parcels" Then
                Dim siteIds As ObjectIdCollection = civDoc.GetSiteIds
                ' As with feature lines, the site is opened only to reach its parcels, and the
                ' parcel id itm2 is what is collected.
                For Each itm1 In siteIds
                    Dim site = TryCast(itm1.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Site)
                    Dim parcelIDs As ObjectIdCollection = site.GetParcelIds
                    For Each itm2 In parcelIDs
                        Dim parcel = TryCast(itm2.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Parcel)
                        For Each cItem As String In clbObjects.CheckedItems
                            If parcel.Name = cItem Then GeneralControls.SelObjIdColl.Add(itm2)
                        Next
                    Next
                Next
            ElseIf SetObjectStyleTP.currObject = "Pipes" Then
                Dim pipenetIds As ObjectIdCollection = civDoc.GetPipeNetworkIds
                ' Each pipe network is opened to read its pipe ids. The pipe's own id itm2 is the
                ' one collected.
                For Each itm1 In pipenetIds
                    Dim network = TryCast(itm1.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Network)
                    Dim pipeIDs As ObjectIdCollection = network.GetPipeIds
                    For Each itm2 In pipeIDs
                        Dim pipe = TryCast(itm2.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Pipe)
                        For Each cItem As String In clbObjects.CheckedItems
                            If pipe.Name = cItem Then GeneralControls.SelObjIdColl.Add(itm2)
                        Next
                    Next
                Next
            ElseIf SetObjectStyleTP.currObject = "Profiles" Then
                Dim alignmentIds As ObjectIdCollection = civDoc.GetAlignmentIds
                ' The alignment is only a container here, and the collected ids are profile ids
                ' (itm2).
                For Each itm1 In alignmentIds
                    Dim alignment = TryCast(itm1.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment)
                    Dim profileIds As ObjectIdCollection = alignment.GetProfileIds
                    For Each itm2 In profileIds
                        Dim profile = TryCast(itm2.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Profile)
                        For Each cItem As String In clbObjects.CheckedItems
                            If profile.Name = cItem Then GeneralControls.SelObjIdColl.Add(itm2)
                        Next
                    Next
                Next
            ElseIf SetObjectStyleTP.currObject = "Profile Views" Then
                Dim alignmentIds As ObjectIdCollection = civDoc.GetAlignmentIds
                ' Profile views are collected by their own ids (itm2), reached through each
                ' alignment.
                For Each itm1 In alignmentIds
                    Dim alignment = TryCast(itm1.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment)
                    Dim profileViewIds As ObjectIdCollection = alignment.GetProfileViewIds
                    For Each itm2 In profileViewIds
                        Dim prvw = TryCast(itm2.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.ProfileView)
                        For Each cItem As String In clbObjects.CheckedItems
                            If prvw.Name = cItem Then GeneralControls.SelObjIdColl.Add(itm2)
                        Next
                    Next
                Next
            ElseIf SetObjectStyleTP.currObject = "Sections" Then
                ' The four nested levels must match the Load branch exactly. Otherwise a name
                ' shown in the list might never be found again, and nothing would be added for it.
                Dim alignmentIds As ObjectIdCollection = civDoc.GetAlignmentIds
                For Each itm1 In alignmentIds
                    Dim alignment = TryCast(itm1.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment)
                    Dim sLineGrpIds As ObjectIdCollection = alignment.GetSampleLineGroupIds
                    For Each itm2 In sLineGrpIds
                        Dim ent = TryCast(itm2.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.SampleLineGroup)
                        For Each itm3 In ent.GetSampleLineIds
                            Dim ent1 = TryCast(itm3.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.SampleLine)
                            For Each itm4 In ent1.GetSectionIds
                                Dim ent2 = TryCast(itm4.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Section)
                                For Each cItem As String In clbObjects.CheckedItems
                                    ' Only the innermost id, itm4, is collected, so the caller
                                    ' gets section ids and not sample line or group ids.
                                    If ent2.Name = cItem Then GeneralControls.SelObjIdColl.Add(itm4)
                                Next
                            Next
                        Next
                    Next
                Next
            ElseIf SetObjectStyleTP.currObject = "Section Views" Then
                ' This mirrors the Sections branch but reads GetSectionViewIds from each sample
                ' line.
                Dim alignmentIds As ObjectIdCollection = civDoc.GetAlignmentIds
                For Each itm1 In alignmentIds
                    Dim alignment = TryCast(itm1.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment)
                    Dim sLineGrpIds As ObjectIdCollection = alignment.GetSampleLineGroupIds
                    For Each itm2 In sLineGrpIds
                        Dim ent = TryCast(itm2.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.SampleLineGroup)
                        For Each itm3 In ent.GetSampleLineIds
                            Dim ent1 = TryCast(itm3.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.SampleLine)
                            For Each itm4 In ent1.GetSectionViewIds
                                Dim ent2 = TryCast(itm4.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.SectionView)
                                For Each cItem As String In clbObjects.CheckedItems
                                    ' itm4 here is a section view id taken from the sample line at
                                    ' that level.
                                    If ent2.Name = cItem Then GeneralControls.SelObjIdColl.Add(itm4)
                                Next
                            Next
                        Next
                    Next
                Next
            ElseIf SetObjectStyleTP.currObject = "Structures" Then
                ' Structures use the same network traversal as pipes, but the loop variables shift
                ' (itm2 is the network, itm3 the structure). The collected id is itm3.
                Dim pipenetIds As ObjectIdCollection = civDoc.GetPipeNetworkIds
                For Each itm2 In pipenetIds
                    Dim network = TryCast(itm2.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Network)
                    Dim structIDs As ObjectIdCollection = network.GetStructureIds
                    For Each itm3 In structIDs
                        Dim struct = TryCast(itm3.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Structure)
                        For Each cItem As String In clbObjects.CheckedItems
                            If struct.Name = cItem Then GeneralControls.SelObjIdColl.Add(itm3)
                        Next
                    Next
                Next
            ElseIf SetObjectStyleTP.currObject = "Surfaces" Then
                Dim surfaceIds As ObjectIdCollection = civDoc.GetSurfaceIds
                ' The loop variable is typed explicitly as ObjectId here, while the other branches
                ' leave it to inference from the collection's enumerator.
                For Each itm As ObjectId In surfaceIds
                    Dim surface = TryCast(itm.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
                    For Each cItem As String In clbObjects.CheckedItems
                        If surface.Name = cItem Then GeneralControls.SelObjIdColl.Add(itm)
                    Next
                Next
            End If
            ' All objects were opened ForRead, so Commit only closes the transaction. The
            ' selection lives in SelObjIdColl, not in the drawing.
            acTrans.Commit()
        End Using
        ' OK is returned even when no rows are checked. In that case nothing is appended, and the
        ' caller sees SelObjIdColl exactly as it was before the dialog.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel leaves SelObjIdColl untouched and reports Cancel, so the caller can tell a cancelled
    ''' dialog from an empty selection.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Setting Sorted to True makes the CheckedListBox sort its current items alphabetically.
    ''' Setting it back to False keeps that order but stops later additions from being kept sorted,
    ''' so the button performs a single sort on demand.
    ''' </summary>
    Private Sub btnSrt_Click(sender As Object, e As EventArgs) Handles btnSrt.Click
        'Sort Items
        clbObjects.Sorted = True
        clbObjects.Sorted = False
    End Sub

    ''' <summary>
    ''' Checks every row by index. On an empty list, 0 To -1 runs no iterations, so the button does
    ''' nothing.
    ''' </summary>
    Private Sub btnSelAll_Click(sender As Object, e As EventArgs) Handles btnSelAll.Click
        'Select All
        For i As Short = 0 To (clbObjects.Items.Count - 1)
            clbObjects.SetItemChecked(i, True)
        Next
    End Sub

    ''' <summary>
    ''' Clears every check the same way. Because OK reads only CheckedItems, a later OK then adds no
    ''' ids.
    ''' </summary>
    Private Sub btnSelNon_Click(sender As Object, e As EventArgs) Handles btnSelNon.Click
        'Select None
        For i As Short = 0 To (clbObjects.Items.Count - 1)
            clbObjects.SetItemChecked(i, False)
        Next
    End Sub

    ''' <summary>
    ''' Each row's new state is the opposite of its current state. For example, with rows checked,
    ''' unchecked and checked, the rows become unchecked, checked and unchecked.
    ''' </summary>
    Private Sub btnInv_Click(sender As Object, e As EventArgs) Handles btnInv.Click
        'Invert All Toggles
        For i As Integer = 0 To (clbObjects.Items.Count - 1)
            clbObjects.SetItemChecked(i, Not (clbObjects.GetItemChecked(i)))
        Next
    End Sub

End Class
