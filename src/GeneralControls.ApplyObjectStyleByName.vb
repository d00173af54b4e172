' Assigns a named Civil 3D style to every drawing object of one chosen kind whose name equals a
' given string, working in the active document. A single shared method locks the document, opens
' one transaction on the working database, and branches on an object-kind string to one of ten
' search blocks. Each block first scans that kind's style collection for a style with the
' requested name, then walks the drawing's object tree for that kind (alignments, sites, pipe
' networks, sample lines or surfaces) and restyles each object whose name matches. All changes are
' committed together when the transaction ends, and one command-line message is written for each
' object changed.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

Partial Public Class GeneralControls

    ''' <summary>
    ''' ObjectType must equal one of ten fixed labels as written below, for example "Feature Lines"
    ''' with its space and capitals; otherwise no branch runs and the transaction commits with
    ''' nothing changed. The search never stops at the first hit: every object of the chosen kind
    ''' whose Name equals ObjectName receives the style, so two pipes both named P1 in different
    ''' networks are both changed and two messages are printed. If StyleName matches no style, or
    ''' ObjectName matches no object, nothing is changed and nothing is printed.
    ''' </summary>
    Public Shared Sub oldApplyObjectStyle(ByVal ObjectType As String, ByVal ObjectName As String, ByVal StyleName As String)

        'get current drawing information
        Dim acDoc As Document
        acDoc = Core.Application.DocumentManager.MdiActiveDocument
        ' The editor of the active document is used only to print one progress message after each
        ' style change.
        Dim acCurEd As Editor
        acCurEd = acDoc.Editor

        'get Autocad Civil 3D information
        Dim doc As CivilDocument
        ' The Civil document supplies both the style collections and the top-level id lists
        ' (alignments, sites, pipe networks, surfaces) from which each branch starts its search.
        doc = CivilApplication.ActiveDocument

        'Start transaction
        Using acDoc.LockDocument()
            ' Every ObjectId.GetObject call below opens its object through this top transaction,
            ' so nothing is closed by hand and all objects opened during the walk are released
            ' when the transaction ends.
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                ' Labels are tested in order and only the first match runs; every branch has the
                ' same two stages: find the style by name, then walk the objects and restyle those
                ' with a matching name.
                If ObjectType = "Alignments" Then
                    'Get the Style Object            
                    Dim alignmentstylecol As AlignmentStyleCollection
                    alignmentstylecol = doc.Styles.AlignmentStyles
                    ' Each singlestyle is an ObjectId opened read-only just to read its name. The
                    ' loop keeps going after a match, so the object walk below runs once for each
                    ' style in the collection whose Name equals StyleName.
                    For Each singlestyle In alignmentstylecol

                        Dim style As AlignmentStyle
                        style = TryCast(singlestyle.GetObject(OpenMode.ForRead), AlignmentStyle)

                        ' For every style whose name differs, this iteration does nothing further
                        ' and the scan moves to the next style.
                        If style.Name = StyleName Then

                            ' Loop through the list of Alignments and assign the style
                            Dim alignmentIds As ObjectIdCollection = doc.GetAlignmentIds

                            ' Alignments come straight from the document's alignment id list, so
                            ' this branch needs only one inner loop, unlike the site, network and
                            ' sample-line branches below.
                            For Each AlignID As ObjectId In alignmentIds

                                Dim AlignObj As Alignment = TryCast(AlignID.GetObject(OpenMode.ForRead), Alignment)
                                If AlignObj.Name = ObjectName Then

                                    ' The object was opened for read; UpgradeOpen switches it to
                                    ' write so StyleId can be set, and DowngradeOpen returns it to
                                    ' read so it stays in the same state as every other object
                                    ' opened in the walk. The same three steps are used in every
                                    ' branch.
                                    AlignObj.UpgradeOpen()
                                    AlignObj.StyleId = style.ObjectId
                                    AlignObj.DowngradeOpen()

                                    ' vbLf starts each message on its own line in the command
                                    ' window; the trailing dots are plain text.
                                    acCurEd.WriteMessage(vbLf & "Selected alignment " & ObjectName & " style changed to " & StyleName & " ... ")

                                End If

                            Next

                        End If

                    Next

                ElseIf ObjectType = "Feature Lines" Then
                    'Get the Style Object            
                    Dim featurelinestylecol As FeatureLineStyleCollection
                    featurelinestylecol = doc.Styles.FeatureLineStyles
                    For Each singlestyle In featurelinestylecol

                        Dim style As FeatureLineStyle
                        style = TryCast(singlestyle.GetObject(OpenMode.ForRead), FeatureLineStyle)

                        If style.Name = StyleName Then

                            ' Feature lines are reached through sites: each site in the document
                            ' is opened read-only and its own feature-line ids are scanned, so a
                            ' matching name is looked for in every site.
                            Dim siteIds As ObjectIdCollection = doc.GetSiteIds
                            For Each siteID As ObjectId In siteIds
                                Dim siteObj As Site = TryCast(siteID.GetObject(OpenMode.ForRead), Site)


                                ' Loop through all of the sites
                                Dim featlineIds As ObjectIdCollection = siteObj.GetFeatureLineIds
                                For Each featlineID As ObjectId In featlineIds

                                    Dim FeatObj As FeatureLine = TryCast(featlineID.GetObject(OpenMode.ForRead), FeatureLine)
                                    ' A hit in one site does not end the search; feature lines
                                    ' with the same name in later sites are restyled too.
                                    If FeatObj.Name = ObjectName Then

                                        FeatObj.UpgradeOpen()
                                        FeatObj.StyleId = style.ObjectId
                                        FeatObj.DowngradeOpen()

                                        acCurEd.WriteMessage(vbLf & "Selected feature line " & ObjectName & " style changed to " & StyleName & " ... ")

                                    End If
                                Next

                            Next

                        End If

                    Next

                ElseIf ObjectType = "Parcels" Then
                    'Get the Style Object            
                    Dim parcelstylecol As ParcelStyleCollection
                    parcelstylecol = doc.Styles.ParcelStyles
                    For Each singlestyle In parcelstylecol

                        Dim style As ParcelStyle
                        style = TryCast(singlestyle.GetObject(OpenMode.ForRead), ParcelStyle)

                        If style.Name = StyleName Then

                            ' Parcels use the same site-by-site walk as feature lines, reading
                            ' each site's parcel ids instead.
                            Dim siteIds As ObjectIdCollection = doc.GetSiteIds
                            For Each siteID As ObjectId In siteIds
                                Dim siteObj As Site = TryCast(siteID.GetObject(OpenMode.ForRead), Site)


                                ' Loop through all of the sites
                                Dim parcelIds As ObjectIdCollection = siteObj.GetParcelIds
                                For Each parcelID As ObjectId In parcelIds

                                    Dim parcelObj As Parcel = TryCast(parcelID.GetObject(OpenMode.ForRead), Parcel)
                                    ' Each parcel is compared by its Name property only; the site
                                    ' that holds it is never changed.
                                    If parcelObj.Name = ObjectName Then

                                        parcelObj.UpgradeOpen()
                                        parcelObj.StyleId = style.ObjectId
                                        parcelObj.DowngradeOpen()

                                        acCurEd.WriteMessage(vbLf & "Selected parcel " & ObjectName & " style changed to " & StyleName & " ... ")

                                    End If
                                Next

                            Next

                        End If

                    Next

                ElseIf ObjectType = "Pipes" Then
                    'Get the Style Object            
                    Dim pipestylecol As PipeStyleCollection
                    pipestylecol = doc.Styles.PipeStyles
                    For Each singlestyle In pipestylecol

                        Dim style As PipeStyle
                        style = TryCast(singlestyle.GetObject(OpenMode.ForRead), PipeStyle)

                        If style.Name = StyleName Then

                            ' Loop through the list of pipe networks
                            Dim netIds As ObjectIdCollection = doc.GetPipeNetworkIds

                            ' Pipes are reached through pipe networks: every network in the
                            ' document is opened read-only and all of its pipe ids are scanned.
                            For Each netID As ObjectId In netIds

                                Dim netObj As Network = TryCast(netID.GetObject(OpenMode.ForRead), Network)

                                'loop through all the pipes in the netowrk
                                Dim pipeIds As ObjectIdCollection = netObj.GetPipeIds
                                For Each pipeID As ObjectId In pipeIds

                                    Dim pipeObj As Pipe = TryCast(pipeID.GetObject(OpenMode.ForRead), Pipe)
                                    ' A pipe with the matching name is restyled in every network
                                    ' where one occurs, one message per pipe.
                                    If pipeObj.Name = ObjectName Then

                                        pipeObj.UpgradeOpen()
                                        pipeObj.StyleId = style.ObjectId
                                        pipeObj.DowngradeOpen()

                                        acCurEd.WriteMessage(vbLf & "Selected pipe " & ObjectName & " style changed to " & StyleName & " ... ")

                                    End If

                                Next

                            Next

                        End If

                    Next

                ElseIf ObjectType = "Profiles" Then
                    'Get the Style Object            
                    Dim profilestylecol As ProfileStyleCollection
                    profilestylecol = doc.Styles.ProfileStyles
                    For Each singlestyle In profilestylecol

                        Dim style As ProfileStyle
                        style = TryCast(singlestyle.GetObject(OpenMode.ForRead), ProfileStyle)

                        If style.Name = StyleName Then

                            ' Loop through the list of Alignments and assign the style
                            Dim alignmentIds As ObjectIdCollection = doc.GetAlignmentIds

                            ' Profiles belong to alignments, so each alignment is opened only to
                            ' read its profile ids; the alignment itself is never restyled, even
                            ' when its own name equals ObjectName.
                            For Each AlignID As ObjectId In alignmentIds

                                Dim alignmentObj As Alignment = TryCast(AlignID.GetObject(OpenMode.ForRead), Alignment)


                                ' Loop through all of the profiles
                                Dim profileIds As ObjectIdCollection = alignmentObj.GetProfileIds
                                For Each profileID As ObjectId In profileIds

                                    Dim ProfObj As Profile = TryCast(profileID.GetObject(OpenMode.ForRead), Profile)
                                    ' Every profile of every alignment is compared, so equally
                                    ' named profiles under different alignments all receive the
                                    ' style.
                                    If ProfObj.Name = ObjectName Then

                                        ProfObj.UpgradeOpen()
                                        ProfObj.StyleId = style.ObjectId
                                        ProfObj.DowngradeOpen()

                                        acCurEd.WriteMessage(vbLf & "Selected profile " & ObjectName & " style changed to " & StyleName & " ... ")

                                    End If
                                Next

                            Next

                        End If

                    Next

                ElseIf ObjectType = "Profile Views" Then
                    'Get the Style Object            
                    Dim profileviewstylecol As ProfileViewStyleCollection
                    profileviewstylecol = doc.Styles.ProfileViewStyles
                    For Each singlestyle In profileviewstylecol

                        Dim style As ProfileViewStyle
                        style = TryCast(singlestyle.GetObject(OpenMode.ForRead), ProfileViewStyle)

                        If style.Name = StyleName Then

                            ' Loop through the list of Alignments and assign the style
                            Dim alignmentIds As ObjectIdCollection = doc.GetAlignmentIds

                            ' Profile views are reached the same way, through each alignment's
                            ' profile view ids.
                            For Each AlignID As ObjectId In alignmentIds

                                Dim alignmentObj As Alignment = TryCast(AlignID.GetObject(OpenMode.ForRead), Alignment)


                                ' Loop through all of the profile views
                                Dim ProfViewIds As ObjectIdCollection = alignmentObj.GetProfileViewIds
                                For Each ProfViewID As ObjectId In ProfViewIds

                                    Dim ProfViewObj As ProfileView = TryCast(ProfViewID.GetObject(OpenMode.ForRead), ProfileView)
                                    ' As with profiles, a matching profile view under any
                                    ' alignment is restyled, and the walk continues afterwards.
                                    If ProfViewObj.Name = ObjectName Then

                                        ProfViewObj.UpgradeOpen()
                                        ProfViewObj.StyleId = style.ObjectId
                                        ProfViewObj.DowngradeOpen()

                                        acCurEd.WriteMessage(vbLf & "Selected profile view " & ObjectName & " style changed to " & StyleName & " ... ")


                                    End If
                                Next

                            Next

                        End If

                    Next


                ElseIf ObjectType = "Sections" Then
                    'Get the Style Object            
                    Dim sectionstylecol As SectionStyleCollection
                    sectionstylecol = doc.Styles.SectionStyles
                    For Each singlestyle In sectionstylecol

                        Dim style As SectionStyle
                        style = TryCast(singlestyle.GetObject(OpenMode.ForRead), SectionStyle)

                        If style.Name = StyleName Then

                            ' Loop through the list of Alignments and assign the style
                            Dim alignmentIds As ObjectIdCollection = doc.GetAlignmentIds

                            ' Sections sit four levels down: alignment, its sample line groups,
                            ' each group's sample lines, then each sample line's section ids. With
                            ' 2 alignments, each holding 1 group of 10 sample lines with 3
                            ' sections apiece, 60 sections are opened and compared.
                            For Each alignID As ObjectId In alignmentIds

                                Dim alignmentObj As Alignment = TryCast(alignID.GetObject(OpenMode.ForRead), Alignment)


                                Dim sampleLineGroupIds As ObjectIdCollection = alignmentObj.GetSampleLineGroupIds
                                For Each sampleLineGroupID As ObjectId In sampleLineGroupIds

                                    Dim sampleLineGroupObj As SampleLineGroup = TryCast(sampleLineGroupID.GetObject(OpenMode.ForRead), SampleLineGroup)
                                    ' sampleLineValue and the section ids below have their types
                                    ' inferred from the collections returned, which is why
                                    ' GetObject can be called on them directly.
                                    For Each sampleLineValue In sampleLineGroupObj.GetSampleLineIds

                                        Dim sampleLineObj As SampleLine = TryCast(sampleLineValue.GetObject(OpenMode.ForRead), SampleLine)

                                        ' Loop through all of the sections
                                        For Each sectionValue In sampleLineObj.GetSectionIds

                                            ' Section is written with its full namespace, as
                                            ' Surface is later, because the AutoCAD
                                            ' DatabaseServices namespace imported above also has a
                                            ' type with that short name.
                                            Dim sectionObj As Autodesk.Civil.DatabaseServices.Section = TryCast(sectionValue.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Section)

                                            ' Matching sections anywhere in the four-level tree
                                            ' are restyled; none of the enclosing alignments,
                                            ' groups or sample lines is changed.
                                            If sectionObj.Name = ObjectName Then

                                                sectionObj.UpgradeOpen()
                                                sectionObj.StyleId = style.ObjectId
                                                sectionObj.DowngradeOpen()

                                                acCurEd.WriteMessage(vbLf & "Selected section " & ObjectName & " style changed to " & StyleName & " ... ")

                                            End If
                                        Next

                                    Next

                                Next

                            Next

                        End If

                    Next

                ElseIf ObjectType = "Section Views" Then
                    'Get the Style Object            
                    Dim sectionviewstylecol As SectionViewStyleCollection
                    sectionviewstylecol = doc.Styles.SectionViewStyles
                    For Each singlestyle In sectionviewstylecol

                        Dim style As SectionViewStyle
                        style = TryCast(singlestyle.GetObject(OpenMode.ForRead), SectionViewStyle)

                        If style.Name = StyleName Then

                            ' Loop through the list of Alignments and assign the style
                            Dim alignmentIds As ObjectIdCollection = doc.GetAlignmentIds

                            ' Section views use the same four-level walk as sections, reading each
                            ' sample line's section view ids at the last level.
                            For Each alignID As ObjectId In alignmentIds

                                Dim alignmentObj As Alignment = TryCast(alignID.GetObject(OpenMode.ForRead), Alignment)


                                Dim sampleLineGroupIds As ObjectIdCollection = alignmentObj.GetSampleLineGroupIds
                                For Each sampleLineGroupID As ObjectId In sampleLineGroupIds

                                    Dim sampleLineGroupObj As SampleLineGroup = TryCast(sampleLineGroupID.GetObject(OpenMode.ForRead), SampleLineGroup)
                                    For Each sampleLineValue In sampleLineGroupObj.GetSampleLineIds

                                        Dim sampleLineObj As SampleLine = TryCast(sampleLineValue.GetObject(OpenMode.ForRead), SampleLine)

                                        ' Loop through all of the section views
                                        For Each sectionviewValue In sampleLineObj.GetSectionViewIds

                                            Dim sectionviewObj As SectionView = TryCast(sectionviewValue.GetObject(OpenMode.ForRead), SectionView)

                                            ' Each matching section view is restyled and reported,
                                            ' and the walk goes on through the remaining sample
                                            ' lines and groups.
                                            If sectionviewObj.Name = ObjectName Then

                                                sectionviewObj.UpgradeOpen()
                                                sectionviewObj.StyleId = style.ObjectId
                                                sectionviewObj.DowngradeOpen()

                                                acCurEd.WriteMessage(vbLf & "Selected section view " & ObjectName & " style changed to " & StyleName & " ... ")

                                            End If
                                        Next

                                    Next

                                Next

                            Next

                        End If

                    Next

                ElseIf ObjectType = "Structures" Then
                    'Get the Style Object            
                    Dim structurestylecol As StructureStyleCollection
                    structurestylecol = doc.Styles.StructureStyles
                    For Each singlestyle In structurestylecol

                        Dim style As StructureStyle
                        style = TryCast(singlestyle.GetObject(OpenMode.ForRead), StructureStyle)

                        If style.Name = StyleName Then

                            Dim netIds As ObjectIdCollection = doc.GetPipeNetworkIds

                            ' Structures reuse the pipe-network walk, reading each network's
                            ' structure ids instead of its pipe ids.
                            For Each netID As ObjectId In netIds

                                Dim netObj As Network = TryCast(netID.GetObject(OpenMode.ForRead), Network)

                                'loop through all the structures in the netowrk
                                Dim strIds As ObjectIdCollection = netObj.GetStructureIds
                                For Each strID As ObjectId In strIds

                                    ' Structure is bracketed because it is a reserved word in
                                    ' Visual Basic; the brackets make it the Civil type name.
                                    Dim strObj As [Structure] = TryCast(strID.GetObject(OpenMode.ForRead), [Structure])
                                    If strObj.Name = ObjectName Then

                                        strObj.UpgradeOpen()
                                        strObj.StyleId = style.ObjectId
                                        strObj.DowngradeOpen()

                                        acCurEd.WriteMessage(vbLf & "Selected structure " & ObjectName & " style changed to " & StyleName & " ... ")

                                    End If

                                Next

                            Next

                        End If

                    Next

                ElseIf ObjectType = "Surfaces" Then
                    'Get the Style Object            
                    Dim surfacestylecol As SurfaceStyleCollection
                    surfacestylecol = doc.Styles.SurfaceStyles
                    For Each singlestyle In surfacestylecol

                        Dim style As SurfaceStyle
                        style = TryCast(singlestyle.GetObject(OpenMode.ForRead), SurfaceStyle)

                        If style.Name = StyleName Then

                            ' Loop through the list of Surfaces and assign the style
                            Dim surfaceIds As ObjectIdCollection = doc.GetSurfaceIds

                            ' Surfaces come straight from the document's surface id list, so like
                            ' alignments this branch has one inner loop; each surface is handled
                            ' through the shared Surface base type, whatever kind of surface it
                            ' is.
                            For Each surfaceID As ObjectId In surfaceIds

                                Dim surfaceObj As Autodesk.Civil.DatabaseServices.Surface = TryCast(surfaceID.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
                                ' Only the surface's own style is set here; surfaces with the same
                                ' name are each restyled and each reported.
                                If surfaceObj.Name = ObjectName Then

                                    surfaceObj.UpgradeOpen()
                                    surfaceObj.StyleId = style.ObjectId
                                    surfaceObj.DowngradeOpen()

                                    ' This is the last possible change before the commit below,
                                    ' which applies every restyle from whichever branch ran in one
                                    ' step.
                                    acCurEd.WriteMessage(vbLf & "Selected surface " & ObjectName & " style changed to " & StyleName & " ... ")

                                End If

                            Next

                        End If

                    Next

                End If

                ' One commit after the search keeps every style set above; the transaction stays
                ' open until then, so every object in the walk can still be opened through it.
                tr.Commit()

            End Using ' end of transaction
        End Using 'end of current document

    End Sub ' end of function

End Class
