' Sets the label style of one existing Civil 3D label object, looking the style up by name.
' ApplyLabelStyle takes a label-kind string, the label's ObjectId and a style name. It locks the
' active document, opens a transaction and picks the branch whose label-style collection fits the
' kind. That branch scans the collection and one level of child styles for the name, then opens
' the label for write and puts the found style id into the matching property. Each branch follows
' this search-then-assign order, and the single Commit at the end keeps the change; surface
' contour labels also prompt at the command line for which contour slot to change.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.DataGridView
Imports System.Windows.Forms.DataGridViewCell
Imports System.Windows.Forms.DataGridViewCellStyle
Imports System.Windows.Forms.DataGridViewCellEventArgs

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Windows

Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DataShortcuts
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.Settings
Imports Autodesk.Civil.Runtime


Partial Public Class GeneralControls

    ''' <summary>
    ''' Callers must pass one of the kind strings tested below, such as "Curve" or "Pipe
    ''' Plan/Profile"; any other value matches no branch, so nothing is changed and the empty
    ''' transaction is still committed. objid must name a label of the type that branch assigns it
    ''' to, or the implicit narrowing conversion from GetObject throws InvalidCastException before
    ''' Commit is reached.
    ''' </summary>
    Public Shared Sub ApplyLabelStyle(ByVal ObjectType As String, ByVal objid As ObjectId, ByVal StyleName As String)
        ' The lock is taken on the document shown in the editor, and its Editor is used only by
        ' the surface contour branch to ask for a keyword.
        Dim adoc As Autodesk.AutoCAD.ApplicationServices.Document = _
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = _
            adoc.Editor

        ' The Civil document gives access to the style collections searched in each branch; those
        ' styles are only read here, never modified.
        Dim civDoc As CivilDocument = CivilApplication.ActiveDocument

        ' The lock covers both the style reads and the label write, and because the transaction
        ' block is nested inside it, the transaction is disposed before the lock is released.
        Using docloc As DocumentLock = adoc.LockDocument()

            ' One transaction holds every read of a style and the single write to the label, so
            ' those objects stay valid and open until Commit or disposal.
            Dim tr As Transaction = _
                    HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            ' Using guarantees Dispose on every exit path; if an exception escapes before Commit,
            ' the disposed transaction is aborted and the label keeps its previous style.
            Using (tr)

                ' An ObjectId is a structure that starts as ObjectId.Null and stays Null if the
                ' name is found nowhere, and that Null is what gets assigned. No loop exits early,
                ' so a later match overwrites an earlier one: if root A is named "Std" and root B
                ' has a child named "Std", A is taken first, then B's child replaces it.
                Dim LabelStyleId As ObjectId

                ' Branches are chosen by string equality on ObjectType, and only the first equal
                ' branch runs, so spacing and punctuation of the kind string must match the
                ' literals exactly.
                If ObjectType = "Curve" Then
                    ' General segment labels carry separate line and curve style slots; this
                    ' branch fills only the curve slot.
                    Dim StyleHolder As Autodesk.Civil.DatabaseServices.GeneralSegmentLabel
                    Dim docLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle

                    'Check in the Root Styles..
                    For Each id As ObjectId In civDoc.Styles.LabelStyles.GeneralCurveLabelStyles

                        ' GetObject returns a DBObject, and assigning it to a LabelStyle variable
                        ' is an implicit narrowing conversion that needs Option Strict Off and
                        ' throws if the id is not a label style.
                        docLabelStyle = id.GetObject(OpenMode.ForRead)
                        ' A root whose name matches is taken and its children are skipped; only a
                        ' root that does not match has its children checked.
                        If docLabelStyle.Name = StyleName Then
                            LabelStyleId = docLabelStyle.ObjectId
                        Else
                            ' Only the direct children of each root are examined, so styles nested
                            ' two or more levels below a root are never reached by this search.
                            If docLabelStyle.ChildrenCount > 0 Then
                                Dim SubLabelStyleId As ObjectId
                                Dim subdocLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle
                                ' Children are indexed from 0 to ChildrenCount - 1, so with three
                                ' children i takes the values 0, 1 and 2, and with none the guard
                                ' above skips the loop.
                                For i As Integer = 0 To docLabelStyle.ChildrenCount - 1
                                    SubLabelStyleId = docLabelStyle.Item(i)

                                    ' Each child is opened read-only in the same transaction,
                                    ' which is enough because only its Name is compared.
                                    subdocLabelStyle = SubLabelStyleId.GetObject(OpenMode.ForRead)
                                    ' There is no Exit For after a child match, so a later sibling
                                    ' with the same name replaces the id found earlier.
                                    If subdocLabelStyle.Name = StyleName Then
                                        LabelStyleId = subdocLabelStyle.ObjectId
                                    End If
                                Next
                            End If
                        End If
                    Next
                    ' The label is opened for write only after the search has finished, so all
                    ' style lookups are complete before anything is modified.
                    StyleHolder = objid.GetObject(OpenMode.ForWrite)
                    ' Only the curve style slot changes; the line style of the same segment label
                    ' keeps its current value.
                    StyleHolder.CurveLabelStyleId = LabelStyleId

                ElseIf ObjectType = "Line" Then
                    ' Same search as the Curve branch, but over the general line label styles, and
                    ' the result goes into the line slot instead of the curve slot.
                    Dim StyleHolder As Autodesk.Civil.DatabaseServices.GeneralSegmentLabel
                    Dim docLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle

                    'Check in the Root Styles..
                    For Each id As ObjectId In civDoc.Styles.LabelStyles.GeneralLineLabelStyles

                        docLabelStyle = id.GetObject(OpenMode.ForRead)
                        If docLabelStyle.Name = StyleName Then
                            LabelStyleId = docLabelStyle.ObjectId
                        Else
                            If docLabelStyle.ChildrenCount > 0 Then
                                Dim SubLabelStyleId As ObjectId
                                Dim subdocLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle
                                For i As Integer = 0 To docLabelStyle.ChildrenCount - 1
                                    SubLabelStyleId = docLabelStyle.Item(i)
                                    subdocLabelStyle = SubLabelStyleId.GetObject(OpenMode.ForRead)
                                    If subdocLabelStyle.Name = StyleName Then
                                        LabelStyleId = subdocLabelStyle.ObjectId
                                    End If
                                Next
                            End If
                        End If
                    Next

                    StyleHolder = objid.GetObject(OpenMode.ForWrite)
                    ' The curve style slot of this segment label is left untouched.
                    StyleHolder.LineLabelStyleId = LabelStyleId

                ElseIf ObjectType = "Note" Then
                    ' Note labels have a single StyleId, so the found general note style goes
                    ' straight into it.
                    Dim StyleHolder As Autodesk.Civil.DatabaseServices.NoteLabel
                    Dim docLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle

                    'Check in the Root Styles..
                    For Each id As ObjectId In civDoc.Styles.LabelStyles.GeneralNoteLabelStyles

                        docLabelStyle = id.GetObject(OpenMode.ForRead)
                        If docLabelStyle.Name = StyleName Then
                            LabelStyleId = docLabelStyle.ObjectId
                        Else
                            If docLabelStyle.ChildrenCount > 0 Then
                                Dim SubLabelStyleId As ObjectId
                                Dim subdocLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle
                                For i As Integer = 0 To docLabelStyle.ChildrenCount - 1
                                    SubLabelStyleId = docLabelStyle.Item(i)
                                    subdocLabelStyle = SubLabelStyleId.GetObject(OpenMode.ForRead)
                                    If subdocLabelStyle.Name = StyleName Then
                                        LabelStyleId = subdocLabelStyle.ObjectId
                                    End If
                                Next
                            End If
                        End If
                    Next

                    ' As in every branch, this assignment runs whether or not a match was found,
                    ' so an unknown StyleName writes ObjectId.Null to the label.
                    StyleHolder = objid.GetObject(OpenMode.ForWrite)
                    StyleHolder.StyleId = LabelStyleId

                ElseIf ObjectType = "Parcel Area" Then
                    ' Parcel area labels are matched against the parcel area label style
                    ' collection and take one StyleId.
                    Dim StyleHolder As Autodesk.Civil.DatabaseServices.ParcelAreaLabel
                    Dim docLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle

                    'Check in the Root Styles..
                    For Each id As ObjectId In civDoc.Styles.LabelStyles.ParcelLabelStyles.AreaLabelStyles

                        docLabelStyle = id.GetObject(OpenMode.ForRead)
                        If docLabelStyle.Name = StyleName Then
                            LabelStyleId = docLabelStyle.ObjectId
                        Else
                            If docLabelStyle.ChildrenCount > 0 Then
                                Dim SubLabelStyleId As ObjectId
                                Dim subdocLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle
                                For i As Integer = 0 To docLabelStyle.ChildrenCount - 1
                                    SubLabelStyleId = docLabelStyle.Item(i)
                                    subdocLabelStyle = SubLabelStyleId.GetObject(OpenMode.ForRead)
                                    If subdocLabelStyle.Name = StyleName Then
                                        LabelStyleId = subdocLabelStyle.ObjectId
                                    End If
                                Next
                            End If
                        End If
                    Next

                    StyleHolder = objid.GetObject(OpenMode.ForWrite)
                    StyleHolder.StyleId = LabelStyleId

                ElseIf ObjectType = "Parcel Curve" Then
                    ' Parcel segment labels use GeneralSegmentLabel as well, so the target is
                    ' CurveLabelStyleId just as in the Curve branch, but the id comes from the
                    ' parcel curve style collection.
                    Dim StyleHolder As Autodesk.Civil.DatabaseServices.GeneralSegmentLabel
                    Dim docLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle

                    'Check in the Root Styles..
                    For Each id As ObjectId In civDoc.Styles.LabelStyles.ParcelLabelStyles.CurveLabelStyles

                        docLabelStyle = id.GetObject(OpenMode.ForRead)
                        If docLabelStyle.Name = StyleName Then
                            LabelStyleId = docLabelStyle.ObjectId
                        Else
                            If docLabelStyle.ChildrenCount > 0 Then
                                Dim SubLabelStyleId As ObjectId
                                Dim subdocLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle
                                For i As Integer = 0 To docLabelStyle.ChildrenCount - 1
                                    SubLabelStyleId = docLabelStyle.Item(i)
                                    subdocLabelStyle = SubLabelStyleId.GetObject(OpenMode.ForRead)
                                    If subdocLabelStyle.Name = StyleName Then
                                        LabelStyleId = subdocLabelStyle.ObjectId
                                    End If
                                Next
                            End If
                        End If
                    Next

                    StyleHolder = objid.GetObject(OpenMode.ForWrite)
                    StyleHolder.CurveLabelStyleId = LabelStyleId

                ElseIf ObjectType = "Parcel Line" Then
                    ' Mirrors the Parcel Curve branch for the line slot, with styles taken from
                    ' the parcel line collection.
                    Dim StyleHolder As Autodesk.Civil.DatabaseServices.GeneralSegmentLabel
                    Dim docLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle

                    'Check in the Root Styles..
                    For Each id As ObjectId In civDoc.Styles.LabelStyles.ParcelLabelStyles.LineLabelStyles

                        docLabelStyle = id.GetObject(OpenMode.ForRead)
                        If docLabelStyle.Name = StyleName Then
                            LabelStyleId = docLabelStyle.ObjectId
                        Else
                            If docLabelStyle.ChildrenCount > 0 Then
                                Dim SubLabelStyleId As ObjectId
                                Dim subdocLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle
                                For i As Integer = 0 To docLabelStyle.ChildrenCount - 1
                                    SubLabelStyleId = docLabelStyle.Item(i)
                                    subdocLabelStyle = SubLabelStyleId.GetObject(OpenMode.ForRead)
                                    If subdocLabelStyle.Name = StyleName Then
                                        LabelStyleId = subdocLabelStyle.ObjectId
                                    End If
                                Next
                            End If
                        End If
                    Next

                    StyleHolder = objid.GetObject(OpenMode.ForWrite)
                    StyleHolder.LineLabelStyleId = LabelStyleId

                ElseIf ObjectType = "Pipe Cross Section" Then
                    ' Pipe section labels get a style from the pipe cross section collection and
                    ' store it in their single StyleId.
                    Dim StyleHolder As Autodesk.Civil.DatabaseServices.PipeSectionLabel
                    Dim docLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle

                    'Check in the Root Styles..
                    For Each id As ObjectId In civDoc.Styles.LabelStyles.PipeLabelStyles.CrossSectionLabelStyles

                        docLabelStyle = id.GetObject(OpenMode.ForRead)
                        If docLabelStyle.Name = StyleName Then
                            LabelStyleId = docLabelStyle.ObjectId
                        Else
                            If docLabelStyle.ChildrenCount > 0 Then
                                Dim SubLabelStyleId As ObjectId
                                Dim subdocLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle
                                For i As Integer = 0 To docLabelStyle.ChildrenCount - 1
                                    SubLabelStyleId = docLabelStyle.Item(i)
                                    subdocLabelStyle = SubLabelStyleId.GetObject(OpenMode.ForRead)
                                    If subdocLabelStyle.Name = StyleName Then
                                        LabelStyleId = subdocLabelStyle.ObjectId
                                    End If
                                Next
                            End If
                        End If
                    Next

                    StyleHolder = objid.GetObject(OpenMode.ForWrite)
                    StyleHolder.StyleId = LabelStyleId

                ElseIf ObjectType = "Pipe Plan/Profile" Then
                    ' This kind can be either a plan label or a profile label for a pipe, so the
                    ' object is first opened as a plain Entity and its exact runtime type decides
                    ' which typed variable receives the style.
                    Dim tempentity As Autodesk.AutoCAD.DatabaseServices.Entity
                    Dim StyleHolder As Autodesk.Civil.DatabaseServices.PipeLabel
                    Dim ProfileStyleHolder As Autodesk.Civil.DatabaseServices.PipeProfileLabel
                    Dim docLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle

                    'Check in the Root Styles..
                    For Each id As ObjectId In civDoc.Styles.LabelStyles.PipeLabelStyles.PlanProfileLabelStyles

                        docLabelStyle = id.GetObject(OpenMode.ForRead)
                        If docLabelStyle.Name = StyleName Then
                            LabelStyleId = docLabelStyle.ObjectId
                        Else
                            If docLabelStyle.ChildrenCount > 0 Then
                                Dim SubLabelStyleId As ObjectId
                                Dim subdocLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle
                                For i As Integer = 0 To docLabelStyle.ChildrenCount - 1
                                    SubLabelStyleId = docLabelStyle.Item(i)
                                    subdocLabelStyle = SubLabelStyleId.GetObject(OpenMode.ForRead)
                                    If subdocLabelStyle.Name = StyleName Then
                                        LabelStyleId = subdocLabelStyle.ObjectId
                                    End If
                                Next
                            End If
                        End If
                    Next

                    ' The object is opened as Entity only so that its runtime type can be read
                    ' before choosing the typed assignment.
                    tempentity = objid.GetObject(OpenMode.ForWrite)
                    ' GetType is compared for exact equality, so a subclass of PipeLabel would not
                    ' match; if the object is neither type, no style is set and the transaction
                    ' still commits.
                    If tempentity.GetType = GetType(Autodesk.Civil.DatabaseServices.PipeLabel) Then
                        StyleHolder = objid.GetObject(OpenMode.ForWrite)
                        StyleHolder.StyleId = LabelStyleId
                    End If
                    ' The two checks are independent, and at most one can pass, since one runtime
                    ' type cannot equal two different types.
                    If tempentity.GetType = GetType(Autodesk.Civil.DatabaseServices.PipeProfileLabel) Then
                        ProfileStyleHolder = objid.GetObject(OpenMode.ForWrite)
                        ProfileStyleHolder.StyleId = LabelStyleId
                    End If

                ElseIf ObjectType = "Profile View Depth" Then
                    ' Depth labels on a profile view take a style from the profile view depth
                    ' collection.
                    Dim StyleHolder As Autodesk.Civil.DatabaseServices.ProfileViewDepthLabel
                    Dim docLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle

                    'Check in the Root Styles..
                    For Each id As ObjectId In civDoc.Styles.LabelStyles.ProfileViewLabelStyles.DepthLabelStyles

                        docLabelStyle = id.GetObject(OpenMode.ForRead)
                        If docLabelStyle.Name = StyleName Then
                            LabelStyleId = docLabelStyle.ObjectId
                        Else
                            If docLabelStyle.ChildrenCount > 0 Then
                                Dim SubLabelStyleId As ObjectId
                                Dim subdocLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle
                                For i As Integer = 0 To docLabelStyle.ChildrenCount - 1
                                    SubLabelStyleId = docLabelStyle.Item(i)
                                    subdocLabelStyle = SubLabelStyleId.GetObject(OpenMode.ForRead)
                                    If subdocLabelStyle.Name = StyleName Then
                                        LabelStyleId = subdocLabelStyle.ObjectId
                                    End If
                                Next
                            End If
                        End If
                    Next

                    StyleHolder = objid.GetObject(OpenMode.ForWrite)
                    StyleHolder.StyleId = LabelStyleId

                ElseIf ObjectType = "Profile View Station/Elevation" Then
                    ' Station and elevation labels on a profile view use the profile view
                    ' station/elevation collection.
                    Dim StyleHolder As Autodesk.Civil.DatabaseServices.StationElevationLabel
                    Dim docLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle

                    'Check in the Root Styles..
                    For Each id As ObjectId In civDoc.Styles.LabelStyles.ProfileViewLabelStyles.StationElevationLabelStyles

                        docLabelStyle = id.GetObject(OpenMode.ForRead)
                        If docLabelStyle.Name = StyleName Then
                            LabelStyleId = docLabelStyle.ObjectId
                        Else
                            If docLabelStyle.ChildrenCount > 0 Then
                                Dim SubLabelStyleId As ObjectId
                                Dim subdocLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle
                                For i As Integer = 0 To docLabelStyle.ChildrenCount - 1
                                    SubLabelStyleId = docLabelStyle.Item(i)
                                    subdocLabelStyle = SubLabelStyleId.GetObject(OpenMode.ForRead)
                                    If subdocLabelStyle.Name = StyleName Then
                                        LabelStyleId = subdocLabelStyle.ObjectId
                                    End If
                                Next
                            End If
                        End If
                    Next

                    StyleHolder = objid.GetObject(OpenMode.ForWrite)
                    StyleHolder.StyleId = LabelStyleId

                ElseIf ObjectType = "Structure Plan" Then
                    ' Structure plan labels are matched against StructureLabelStyles.LabelStyles.
                    Dim StyleHolder As Autodesk.Civil.DatabaseServices.StructureLabel
                    Dim docLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle

                    'Check in the Root Styles..
                    For Each id As ObjectId In civDoc.Styles.LabelStyles.StructureLabelStyles.LabelStyles

                        docLabelStyle = id.GetObject(OpenMode.ForRead)
                        If docLabelStyle.Name = StyleName Then
                            LabelStyleId = docLabelStyle.ObjectId
                        Else
                            If docLabelStyle.ChildrenCount > 0 Then
                                Dim SubLabelStyleId As ObjectId
                                Dim subdocLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle
                                For i As Integer = 0 To docLabelStyle.ChildrenCount - 1
                                    SubLabelStyleId = docLabelStyle.Item(i)
                                    subdocLabelStyle = SubLabelStyleId.GetObject(OpenMode.ForRead)
                                    If subdocLabelStyle.Name = StyleName Then
                                        LabelStyleId = subdocLabelStyle.ObjectId
                                    End If
                                Next
                            End If
                        End If
                    Next

                    StyleHolder = objid.GetObject(OpenMode.ForWrite)
                    StyleHolder.StyleId = LabelStyleId

                ElseIf ObjectType = "Structure Profile" Then
                    ' This branch searches the same StructureLabelStyles.LabelStyles collection as
                    ' Structure Plan, then writes the result to a structure profile label.
                    Dim StyleHolder As Autodesk.Civil.DatabaseServices.StructureProfileLabel
                    Dim docLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle

                    'Check in the Root Styles..
                    For Each id As ObjectId In civDoc.Styles.LabelStyles.StructureLabelStyles.LabelStyles

                        docLabelStyle = id.GetObject(OpenMode.ForRead)
                        If docLabelStyle.Name = StyleName Then
                            LabelStyleId = docLabelStyle.ObjectId
                        Else
                            If docLabelStyle.ChildrenCount > 0 Then
                                Dim SubLabelStyleId As ObjectId
                                Dim subdocLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle
                                For i As Integer = 0 To docLabelStyle.ChildrenCount - 1
                                    SubLabelStyleId = docLabelStyle.Item(i)
                                    subdocLabelStyle = SubLabelStyleId.GetObject(OpenMode.ForRead)
                                    If subdocLabelStyle.Name = StyleName Then
                                        LabelStyleId = subdocLabelStyle.ObjectId
                                    End If
                                Next
                            End If
                        End If
                    Next

                    StyleHolder = objid.GetObject(OpenMode.ForWrite)
                    StyleHolder.StyleId = LabelStyleId

                ElseIf ObjectType = "Structure Section" Then
                    ' Again searches StructureLabelStyles.LabelStyles; the found id goes to a
                    ' structure section label.
                    Dim StyleHolder As Autodesk.Civil.DatabaseServices.StructureSectionLabel
                    Dim docLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle

                    'Check in the Root Styles..
                    For Each id As ObjectId In civDoc.Styles.LabelStyles.StructureLabelStyles.LabelStyles

                        docLabelStyle = id.GetObject(OpenMode.ForRead)
                        If docLabelStyle.Name = StyleName Then
                            LabelStyleId = docLabelStyle.ObjectId
                        Else
                            If docLabelStyle.ChildrenCount > 0 Then
                                Dim SubLabelStyleId As ObjectId
                                Dim subdocLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle
                                For i As Integer = 0 To docLabelStyle.ChildrenCount - 1
                                    SubLabelStyleId = docLabelStyle.Item(i)
                                    subdocLabelStyle = SubLabelStyleId.GetObject(OpenMode.ForRead)
                                    If subdocLabelStyle.Name = StyleName Then
                                        LabelStyleId = subdocLabelStyle.ObjectId
                                    End If
                                Next
                            End If
                        End If
                    Next

                    StyleHolder = objid.GetObject(OpenMode.ForWrite)
                    StyleHolder.StyleId = LabelStyleId


                ElseIf ObjectType = "Surface Contour" Then
                    ' A contour label group has three style slots, for major, minor and user
                    ' contours, and one found style can go into only one of them, chosen by the
                    ' user below.
                    Dim StyleHolder As Autodesk.Civil.DatabaseServices.SurfaceContourLabelGroup
                    Dim docLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle

                    'Check in the Root Styles..
                    For Each id As ObjectId In civDoc.Styles.LabelStyles.SurfaceLabelStyles.ContourLabelStyles

                        docLabelStyle = id.GetObject(OpenMode.ForRead)
                        If docLabelStyle.Name = StyleName Then
                            LabelStyleId = docLabelStyle.ObjectId
                        Else
                            If docLabelStyle.ChildrenCount > 0 Then
                                Dim SubLabelStyleId As ObjectId
                                Dim subdocLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle
                                For i As Integer = 0 To docLabelStyle.ChildrenCount - 1
                                    SubLabelStyleId = docLabelStyle.Item(i)
                                    subdocLabelStyle = SubLabelStyleId.GetObject(OpenMode.ForRead)
                                    If subdocLabelStyle.Name = StyleName Then
                                        LabelStyleId = subdocLabelStyle.ObjectId
                                    End If
                                Next
                            End If
                        End If
                    Next

                    ' The group is opened for write before the prompt, so it stays open for write
                    ' in the transaction while the command line waits for input.
                    StyleHolder = objid.GetObject(OpenMode.ForWrite)
                    ' The empty string given to the constructor is replaced by the Message set on
                    ' the next line.
                    Dim opts As New PromptKeywordOptions("")
                    opts.Message = vbLf & "Set Contour Label to Modify: "
                    ' In AutoCAD keyword prompts the capital letters of a keyword act as its
                    ' shortcut, so "Major" is answered with M and "mInor" with I; StringResult
                    ' returns the full keyword as written here, which is why the tests below
                    ' compare against these exact spellings.
                    opts.Keywords.Add("Major")
                    opts.Keywords.Add("mInor")
                    opts.Keywords.Add("User")
                    ' Major is offered as the default keyword in the prompt.
                    opts.Keywords.Default = "Major"
                    ' An empty reply is not accepted as a result of its own, so a successful
                    ' prompt yields one of the three keywords.
                    opts.AllowNone = False

                    ' If the user cancels, StringResult matches none of the three tests, so no
                    ' contour slot is changed, but the transaction is still committed.
                    Dim kwdres As PromptResult = ed.GetKeywords(opts)
                    ' Each keyword sets exactly one slot; the other two keep their current styles.
                    If kwdres.StringResult = "Major" Then
                        StyleHolder.MajorContourLabelStyleId = LabelStyleId
                    End If
                    If kwdres.StringResult = "mInor" Then
                        StyleHolder.MinorContourLabelStyleId = LabelStyleId
                    End If
                    If kwdres.StringResult = "User" Then
                        StyleHolder.UserContourLabelStyleId = LabelStyleId
                    End If

                ElseIf ObjectType = "Surface Slope" Then
                    ' Slope labels on a surface take a style from the surface slope collection.
                    Dim StyleHolder As Autodesk.Civil.DatabaseServices.SurfaceSlopeLabel
                    Dim docLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle

                    'Check in the Root Styles..
                    For Each id As ObjectId In civDoc.Styles.LabelStyles.SurfaceLabelStyles.SlopeLabelStyles

                        docLabelStyle = id.GetObject(OpenMode.ForRead)
                        If docLabelStyle.Name = StyleName Then
                            LabelStyleId = docLabelStyle.ObjectId
                        Else
                            If docLabelStyle.ChildrenCount > 0 Then
                                Dim SubLabelStyleId As ObjectId
                                Dim subdocLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle
                                For i As Integer = 0 To docLabelStyle.ChildrenCount - 1
                                    SubLabelStyleId = docLabelStyle.Item(i)
                                    subdocLabelStyle = SubLabelStyleId.GetObject(OpenMode.ForRead)
                                    If subdocLabelStyle.Name = StyleName Then
                                        LabelStyleId = subdocLabelStyle.ObjectId
                                    End If
                                Next
                            End If
                        End If
                    Next

                    StyleHolder = objid.GetObject(OpenMode.ForWrite)
                    StyleHolder.StyleId = LabelStyleId

                ElseIf ObjectType = "Surface Spot Elevation" Then
                    ' Spot elevation labels on a surface use the surface spot elevation
                    ' collection.
                    Dim StyleHolder As Autodesk.Civil.DatabaseServices.SurfaceElevationLabel
                    Dim docLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle

                    'Check in the Root Styles..
                    For Each id As ObjectId In civDoc.Styles.LabelStyles.SurfaceLabelStyles.SpotElevationLabelStyles

                        docLabelStyle = id.GetObject(OpenMode.ForRead)
                        If docLabelStyle.Name = StyleName Then
                            LabelStyleId = docLabelStyle.ObjectId
                        Else
                            If docLabelStyle.ChildrenCount > 0 Then
                                Dim SubLabelStyleId As ObjectId
                                Dim subdocLabelStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle
                                For i As Integer = 0 To docLabelStyle.ChildrenCount - 1
                                    SubLabelStyleId = docLabelStyle.Item(i)
                                    subdocLabelStyle = SubLabelStyleId.GetObject(OpenMode.ForRead)
                                    If subdocLabelStyle.Name = StyleName Then
                                        LabelStyleId = subdocLabelStyle.ObjectId
                                    End If
                                Next
                            End If
                        End If
                    Next

                    StyleHolder = objid.GetObject(OpenMode.ForWrite)
                    StyleHolder.StyleId = LabelStyleId

                End If

                ' Commit runs after whichever branch was taken, or none; without it, disposing the
                ' transaction would throw away the style change.
                tr.Commit()

            End Using

        End Using

    End Sub

End Class
