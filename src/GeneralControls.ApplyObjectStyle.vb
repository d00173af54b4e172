' Sets the display style of a single Civil 3D object in the active drawing, picking the style by
' its name. The caller passes a category label, the object's id and a style name. The label
' chooses which of the document's style collections is searched and which object type the id is
' opened as. Inside one document lock and one transaction, the matching style's id is looked up,
' assigned to the object's StyleId, and a confirmation is written to the command line. Every
' branch repeats the same scan, assign and report steps, so a new category is added by copying one
' branch with its own collection and types.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Colors

Partial Public Class GeneralControls
    ''' <summary>
    ''' ObjectType must exactly equal one of the labels tested below, for example "Profile Views" or
    ''' "Section Views". Any other value matches no branch, so nothing is changed, no message is
    ''' written and the empty transaction is simply committed.
    ''' </summary>
    Public Shared Sub ApplyObjectStyle(ByVal ObjectType As String, ByVal objID As ObjectId, ByVal StyleName As String)
        ' The document is the active one, so this method always works on the drawing in focus.
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acEd As Editor = acDoc.Editor
        ' The Civil document supplies the per-type style collections that each branch searches
        ' through civDoc.Styles.
        Dim civDoc As CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        ' The lock is held for the whole read-modify-commit sequence, which matters when this is
        ' called from outside a command context, such as a palette or form event, where writing to
        ' an unlocked document is refused.
        Using acDoc.LockDocument
            ' A single transaction covers both the style reads and the object write. If an
            ' exception leaves this Using block before Commit, the transaction is disposed
            ' uncommitted and the StyleId change is rolled back.
            Using acTrans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                ' Starts as a default ObjectId and is only filled in by a successful name match
                ' during the scan below.
                Dim acStyleID As New ObjectId
                If ObjectType = "Alignments" Then 'alignments
                    Dim acStyColl As AlignmentStyleCollection = civDoc.Styles.AlignmentStyles
                    ' Each entry in a style collection is an ObjectId, so each style has to be
                    ' opened to read its name. Read mode is enough because the styles themselves
                    ' are never changed.
                    For Each acObjID As ObjectId In acStyColl
                        Dim acObj As Autodesk.AutoCAD.DatabaseServices.DBObject = acObjID.GetObject(OpenMode.ForRead)
                        Dim acSty As AlignmentStyle = TryCast(acObj, AlignmentStyle)
                        ' The loop has no Exit For, so every style is visited, and if more than
                        ' one matched StyleName the last one in collection order would be the one
                        ' applied.
                        If acSty.Name = StyleName Then
                            acStyleID = acSty.ObjectId
                        End If
                    Next
                    ' The object is opened ForWrite through the transaction because assigning
                    ' StyleId modifies it, and only objects opened for write in this transaction
                    ' are saved by the Commit at the end.
                    Dim acTarget As Autodesk.Civil.DatabaseServices.Alignment = TryCast(objID.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Alignment)
                    acTarget.StyleId = acStyleID
                    ' The leading vbLf starts each report on a fresh command-line line, and the
                    ' object's own Name is included so the user can tell which object changed.
                    acEd.WriteMessage(vbLf & "Selected alignment " & acTarget.Name & " style changed to " & StyleName & " ... ")
                ElseIf ObjectType = "Feature Lines" Then 'feature lines
                    Dim acStyColl As FeatureLineStyleCollection = civDoc.Styles.FeatureLineStyles
                    For Each acObjID As ObjectId In acStyColl
                        Dim acObj As Autodesk.AutoCAD.DatabaseServices.DBObject = acObjID.GetObject(OpenMode.ForRead)
                        Dim acSty As FeatureLineStyle = TryCast(acObj, FeatureLineStyle)
                        If acSty.Name = StyleName Then
                            acStyleID = acSty.ObjectId
                        End If
                    Next
                    Dim acTarget As Autodesk.Civil.DatabaseServices.FeatureLine = TryCast(objID.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.FeatureLine)
                    acTarget.StyleId = acStyleID
                    acEd.WriteMessage(vbLf & "Selected feature line " & acTarget.Name & " style changed to " & StyleName & " ... ")
                ElseIf ObjectType = "Parcels" Then 'parcels
                    Dim acStyColl As ParcelStyleCollection = civDoc.Styles.ParcelStyles
                    For Each acObjID As ObjectId In acStyColl
                        Dim acObj As Autodesk.AutoCAD.DatabaseServices.DBObject = acObjID.GetObject(OpenMode.ForRead)
                        Dim acSty As ParcelStyle = TryCast(acObj, ParcelStyle)
                        If acSty.Name = StyleName Then
                            acStyleID = acSty.ObjectId
                        End If
                    Next
                    Dim acTarget As Autodesk.Civil.DatabaseServices.Parcel = TryCast(objID.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Parcel)
                    acTarget.StyleId = acStyleID
                    acEd.WriteMessage(vbLf & "Selected parcel " & acTarget.Name & " style changed to " & StyleName & " ... ")
                ElseIf ObjectType = "Pipes" Then 'pipes
                    Dim acStyColl As PipeStyleCollection = civDoc.Styles.PipeStyles
                    For Each acObjID As ObjectId In acStyColl
                        Dim acObj As Autodesk.AutoCAD.DatabaseServices.DBObject = acObjID.GetObject(OpenMode.ForRead)
                        Dim acSty As PipeStyle = TryCast(acObj, PipeStyle)
                        If acSty.Name = StyleName Then
                            acStyleID = acSty.ObjectId
                        End If
                    Next
                    Dim acTarget As Autodesk.Civil.DatabaseServices.Pipe = TryCast(objID.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Pipe)
                    acTarget.StyleId = acStyleID
                    acEd.WriteMessage(vbLf & "Selected pipe " & acTarget.Name & " style changed to " & StyleName & " ... ")
                ElseIf ObjectType = "Profiles" Then 'profile
                    Dim acStyColl As ProfileStyleCollection = civDoc.Styles.ProfileStyles
                    For Each acObjID As ObjectId In acStyColl
                        Dim acObj As Autodesk.AutoCAD.DatabaseServices.DBObject = acObjID.GetObject(OpenMode.ForRead)
                        Dim acSty As ProfileStyle = TryCast(acObj, ProfileStyle)
                        If acSty.Name = StyleName Then
                            acStyleID = acSty.ObjectId
                        End If
                    Next
                    Dim acTarget As Autodesk.Civil.DatabaseServices.Profile = TryCast(objID.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Profile)
                    acTarget.StyleId = acStyleID
                    acEd.WriteMessage(vbLf & "Selected profile " & acTarget.Name & " style changed to " & StyleName & " ... ")
                ElseIf ObjectType = "Profile Views" Then 'profile view
                    Dim acStyColl As ProfileViewStyleCollection = civDoc.Styles.ProfileViewStyles
                    For Each acObjID As ObjectId In acStyColl
                        Dim acObj As Autodesk.AutoCAD.DatabaseServices.DBObject = acObjID.GetObject(OpenMode.ForRead)
                        Dim acSty As ProfileViewStyle = TryCast(acObj, ProfileViewStyle)
                        If acSty.Name = StyleName Then
                            acStyleID = acSty.ObjectId
                        End If
                    Next
                    Dim acTarget As Autodesk.Civil.DatabaseServices.ProfileView = TryCast(objID.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.ProfileView)
                    acTarget.StyleId = acStyleID
                    acEd.WriteMessage(vbLf & "Selected profile view " & acTarget.Name & " style changed to " & StyleName & " ... ")
                ElseIf ObjectType = "Sections" Then 'section
                    Dim acStyColl As SectionStyleCollection = civDoc.Styles.SectionStyles
                    For Each acObjID As ObjectId In acStyColl
                        Dim acObj As Autodesk.AutoCAD.DatabaseServices.DBObject = acObjID.GetObject(OpenMode.ForRead)
                        Dim acSty As SectionStyle = TryCast(acObj, SectionStyle)
                        If acSty.Name = StyleName Then
                            acStyleID = acSty.ObjectId
                        End If
                    Next
                    Dim acTarget As Autodesk.Civil.DatabaseServices.Section = TryCast(objID.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Section)
                    acTarget.StyleId = acStyleID
                    acEd.WriteMessage(vbLf & "Selected section " & acTarget.Name & " style changed to " & StyleName & " ... ")
                ElseIf ObjectType = "Section Views" Then 'section view
                    Dim acStyColl As SectionViewStyleCollection = civDoc.Styles.SectionViewStyles
                    For Each acObjID As ObjectId In acStyColl
                        Dim acObj As Autodesk.AutoCAD.DatabaseServices.DBObject = acObjID.GetObject(OpenMode.ForRead)
                        Dim acSty As SectionViewStyle = TryCast(acObj, SectionViewStyle)
                        If acSty.Name = StyleName Then
                            acStyleID = acSty.ObjectId
                        End If
                    Next
                    Dim acTarget As Autodesk.Civil.DatabaseServices.SectionView = TryCast(objID.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.SectionView)
                    acTarget.StyleId = acStyleID
                    acEd.WriteMessage(vbLf & "Selected section view " & acTarget.Name & " style changed to " & StyleName & " ... ")
                ElseIf ObjectType = "Structures" Then 'structure
                    Dim acStyColl As StructureStyleCollection = civDoc.Styles.StructureStyles
                    For Each acObjID As ObjectId In acStyColl
                        Dim acObj As Autodesk.AutoCAD.DatabaseServices.DBObject = acObjID.GetObject(OpenMode.ForRead)
                        Dim acSty As StructureStyle = TryCast(acObj, StructureStyle)
                        If acSty.Name = StyleName Then
                            acStyleID = acSty.ObjectId
                        End If
                    Next
                    ' Structure is a Visual Basic keyword, so the Civil type name has to be
                    ' written in square brackets to be used as a type.
                    Dim acTarget As Autodesk.Civil.DatabaseServices.[Structure] = TryCast(objID.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.[Structure])
                    acTarget.StyleId = acStyleID
                    acEd.WriteMessage(vbLf & "Selected structure " & acTarget.Name & " style changed to " & StyleName & " ... ")
                ElseIf ObjectType = "Surfaces" Then 'surface
                    Dim acStyColl As SurfaceStyleCollection = civDoc.Styles.SurfaceStyles
                    For Each acObjID As ObjectId In acStyColl
                        Dim acObj As Autodesk.AutoCAD.DatabaseServices.DBObject = acObjID.GetObject(OpenMode.ForRead)
                        Dim acSty As SurfaceStyle = TryCast(acObj, SurfaceStyle)
                        If acSty.Name = StyleName Then
                            acStyleID = acSty.ObjectId
                        End If
                    Next
                    ' The cast is to the Surface base type, so any surface subtype, such as a TIN
                    ' or grid surface, is accepted by this branch.
                    Dim acTarget As Autodesk.Civil.DatabaseServices.Surface = TryCast(objID.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Surface)
                    acTarget.StyleId = acStyleID
                    acEd.WriteMessage(vbLf & "Selected surface " & acTarget.Name & " style changed to " & StyleName & " ... ")
                End If


                ' Commit is what makes the StyleId assignment permanent; without it the Using
                ' blocks would dispose the transaction and discard the change even though the
                ' success message had already been written.
                acTrans.Commit()
            End Using
        End Using
    End Sub

End Class
