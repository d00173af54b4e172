' Lets the user restyle labels in the active drawing one kind at a time. The ObjectType text picks
' a branch, and each branch prompts for entities of the classes it allows: label classes, or
' parcels for area labels. Every id found is passed to ApplyLabelStyle along with that text and
' SetStyleNm. Each branch repeats the same pass: a fresh shared SelObjIdColl, a new transaction,
' one entity prompt, then a Commit. When SetLabelStyleTP.SelectMultiple is on, answering the
' prompt without a pick opens the ObjectSelection dialog, and any ids in SelObjIdColl afterwards
' are processed instead of a picked one. SelectionPreview is changed at the start and set back on
' cancel and when a branch finishes.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.Settings

Partial Public Class GeneralControls

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    '   SET LABEL STYLES
    '
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Sub SetLabelStyle(ByVal host As GroupBox, _
                                    ByVal ObjectType As String, _
                                    ByVal SetStyleNm As String)

        ' The active document is read once at the start, so every prompt and message below goes to
        ' the drawing that was current when the method began.
        Dim Doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        ' Ed is the same editor as Doc.Editor. The prompts below go through Doc.Editor, and only
        ' the parcel area branch writes a message through Ed.
        Dim Ed As Editor = Doc.Editor

        ' SelectionPreview is changed for the whole command. It is put back from OrigSelPreview on
        ' each way out: a cancel, a pass that ended with zero or several ids, or the end of the
        ' method. Any new exit needs the same restore.
        Dim OrigSelPreview As Integer = CInt(Application.GetSystemVariable("SelectionPreview"))
        ' The read into OrigSelPreview must stay ahead of this line, or the user's value is lost.
        ' Every GetEntity prompt below runs with the value set here.
        Application.SetSystemVariable("SelectionPreview", 2)
        ' sMultiple stays Nothing when list selection is off, and VB concatenation adds no text
        ' for Nothing, so the prompts then end right after the label name.
        Dim sMultiple As String = Nothing
        ' The hint is built once for all branches, while each branch reads the same flag again to
        ' set AllowNone.
        If SetLabelStyleTP.SelectMultiple Then sMultiple = " (or right click to select from list)"


        'CURVE LABELS
        If ObjectType = "Curve" Then
            ' ObjectType is matched against fixed texts in separate If blocks, not ElseIf. The
            ' texts all differ, so at most one block runs, and the matched text goes unchanged to
            ' ApplyLabelStyle. Each pass of this Do is exactly one prompt.
            Do

                ' SelObjIdColl is shared, not local. It is replaced at the top of each pass so ids
                ' from an earlier pass are never styled again. The dialog below opens while this
                ' empty collection is in place, and whatever it holds when the dialog closes is
                ' what gets processed.
                SelObjIdColl = New ObjectIdCollection

                ' This is the top transaction, which ObjectId.GetObject below opens objects
                ' through. Leaving the Using block by Exit Sub, Continue Do or Exit Do disposes
                ' it, and without a Commit that aborts it.
                Using currentTrans As Transaction = _
                    HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    ' The prompt asks for one entity, so each pass handles a single pick unless
                    ' the list dialog is used.
                    Dim Options As New PromptEntityOptions _
                        (vbLf & "Select Curve Label" & sMultiple & ": ")
                    ' SetRejectMessage must be called before AddAllowedClass, which throws without
                    ' it. Keep this order when adding classes in any branch.
                    Options.SetRejectMessage(vbLf & "Selected object is not a curve label... ")
                    ' With False, subclasses of GeneralSegmentLabel also pass the filter. The
                    ' Line, Parcel Curve and Parcel Line branches allow the same class, so the
                    ' prompt itself cannot tell those kinds apart; only the ObjectType text
                    ' differs.
                    Options.AddAllowedClass(GetType(GeneralSegmentLabel), False)
                    ' With AllowNone, pressing Enter or right-clicking returns PromptStatus.None
                    ' instead of a pick. That status is the only way into the list dialog below.
                    If SetLabelStyleTP.SelectMultiple = True Then
                        Options.AllowNone = True
                    End If

                    ' Objects outside the allowed class get the reject message and the prompt
                    ' repeats, so an OK result always carries an id of the allowed class.
                    Dim r As PromptEntityResult = Doc.Editor.GetEntity(Options)

                    ' There are three outcomes. OK adds the picked id. None, reachable only with
                    ' AllowNone set, opens the list dialog. Any other status, such as Esc, ends
                    ' the method.
                    If r.Status <> PromptStatus.OK Then

                        If r.Status = PromptStatus.None Then
                            ' The form is shown modally and disposed by Using. Nothing is read
                            ' from the form itself; only SelObjIdColl is checked once the dialog
                            ' has closed.
                            Using fm As New ObjectSelection
                                Application.ShowModalDialog(fm)
                            End Using
                        Else
                            ' Exit Sub inside the Using disposes currentTrans uncommitted and
                            ' skips the restore at the end of the method, which is why the restore
                            ' has to come first here.
                            Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                            Exit Sub
                        End If
                    Else
                        ' The single picked id is the only entry in the collection for this pass.
                        SelObjIdColl.Add(r.ObjectId)
                    End If

                    ' A count of zero happens when the dialog closes without adding ids. Then
                    ' nothing is opened, no Commit is made, and the disposed transaction has done
                    ' nothing.
                    If SelObjIdColl.Count > 0 Then
                        For Each ObjId As ObjectId In SelObjIdColl
                            ' The id is opened for read through the top transaction. The cast
                            ' result is used without a Nothing check, so every id in SelObjIdColl,
                            ' including ids from the list, must name a GeneralSegmentLabel.
                            Dim CvLbl As GeneralSegmentLabel = _
                                     TryCast(ObjId.GetObject(OpenMode.ForRead), GeneralSegmentLabel)

                            ' CvLbl.ObjectId is the same id as ObjId. ApplyLabelStyle gets the id,
                            ' not the opened object.
                            ApplyLabelStyle(ObjectType, CvLbl.ObjectId, SetStyleNm)
                        Next
                        ' One Commit covers all ids in the pass. If ApplyLabelStyle throws for any
                        ' id, this line is skipped and the transaction is aborted when the Using
                        ' block disposes it.
                        currentTrans.Commit()
                    End If

                    ' Example: one picked label gives Count = 1, so the loop prompts again and the
                    ' user can restyle label after label until Esc. A list of three ids gives
                    ' Count = 3, so the branch ends. A list of exactly one id also loops.
                    If SelObjIdColl.Count = 1 Then
                        ' Continue Do leaves the Using block, so the committed transaction is
                        ' disposed before the next pass opens a new one.
                        Continue Do
                    Else
                        ' The count is 0 or more than 1 here. The restore runs inside the Using,
                        ' before the transaction is disposed and Exit Do ends the branch.
                        Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                    End If

                End Using
                ' Reached only when the count was not 1. The later If blocks do not match, so
                ' control falls to the final restore, which sets the same value a second time.
                Exit Do
            Loop
        End If


        'LINE LABELS
        If ObjectType = "Line" Then
            ' Same pass as the curve branch. The allowed class is again GeneralSegmentLabel, so
            ' only the prompt wording and the "Line" text passed to ApplyLabelStyle differ.
            Do

                SelObjIdColl = New ObjectIdCollection

                Using currentTrans As Transaction = _
                    HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    Dim Options As New PromptEntityOptions _
                        (vbLf & "Select Line Label" & sMultiple & ": ")
                    Options.SetRejectMessage(vbLf & "Selected object is not a line label... ")
                    ' Any segment label the filter accepts can be picked here, including one also
                    ' pickable in the curve branch.
                    Options.AddAllowedClass(GetType(GeneralSegmentLabel), False)
                    If SetLabelStyleTP.SelectMultiple = True Then
                        Options.AllowNone = True
                    End If

                    Dim r As PromptEntityResult = Doc.Editor.GetEntity(Options)

                    If r.Status <> PromptStatus.OK Then
                        If r.Status = PromptStatus.None Then
                            Using fm As New ObjectSelection
                                Application.ShowModalDialog(fm)
                            End Using
                        Else
                            Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                            Exit Sub
                        End If
                    Else
                        SelObjIdColl.Add(r.ObjectId)
                    End If

                    If SelObjIdColl.Count > 0 Then
                        For Each ObjId As ObjectId In SelObjIdColl
                            ' The line branch casts to GeneralSegmentLabel like the curve branch.
                            ' What sets it apart is the "Line" text sent with the id.
                            Dim LnLbl As GeneralSegmentLabel = _
                                     TryCast(ObjId.GetObject(OpenMode.ForRead), GeneralSegmentLabel)

                            ApplyLabelStyle(ObjectType, LnLbl.ObjectId, SetStyleNm)
                        Next
                        ' Committed only after every id in the collection has been handed to
                        ' ApplyLabelStyle.
                        currentTrans.Commit()
                    End If

                    ' Each branch has its own copy of these loop rules. A change to when the loop
                    ' repeats or ends has to be made in every block to keep them alike.
                    If SelObjIdColl.Count = 1 Then
                        Continue Do
                    Else
                        Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                    End If

                End Using
                Exit Do
            Loop
        End If


        'NOTE LABELS
        If ObjectType = "Note" Then
            ' The loop here runs the same way, but with a NoteLabel filter.
            Do

                SelObjIdColl = New ObjectIdCollection

                Using currentTrans As Transaction = _
                    HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    Dim Options As New PromptEntityOptions _
                        (vbLf & "Select Note Label" & sMultiple & ": ")
                    Options.SetRejectMessage(vbLf & "Selected object is not a note label... ")
                    ' NoteLabel is a class of its own, so unlike the segment branches this filter
                    ' rejects curve and line labels.
                    Options.AddAllowedClass(GetType(NoteLabel), False)
                    If SetLabelStyleTP.SelectMultiple = True Then
                        Options.AllowNone = True
                    End If

                    Dim r As PromptEntityResult = Doc.Editor.GetEntity(Options)

                    If r.Status <> PromptStatus.OK Then
                        If r.Status = PromptStatus.None Then
                            Using fm As New ObjectSelection
                                Application.ShowModalDialog(fm)
                            End Using
                        Else
                            Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                            Exit Sub
                        End If
                    Else
                        SelObjIdColl.Add(r.ObjectId)
                    End If

                    If SelObjIdColl.Count > 0 Then
                        For Each ObjId As ObjectId In SelObjIdColl
                            ' The TryCast result is used without a Nothing check, so ids from the
                            ' list must name NoteLabel objects, just as a picked id does.
                            Dim nlbl As NoteLabel = TryCast(ObjId.GetObject(OpenMode.ForRead), NoteLabel)

                            ApplyLabelStyle(ObjectType, nlbl.ObjectId, SetStyleNm)
                        Next
                        currentTrans.Commit()
                    End If

                    If SelObjIdColl.Count = 1 Then
                        Continue Do
                    Else
                        Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                    End If

                End Using
                Exit Do
            Loop
        End If


        'PARCEL AREA LABELS
        If ObjectType = "Parcel Area" Then
            ' The label sits before the Do, so a GoTo from inside the loop starts a new pass
            ' exactly as the top of the loop would, with a new collection and transaction.
            parcelAreaStart:
            Do

                SelObjIdColl = New ObjectIdCollection

                Using currentTrans As Transaction = _
                    HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    Dim Options As New PromptEntityOptions _
                        (vbLf & "Select Parcel Area Label" & sMultiple & ": ")
                    Options.SetRejectMessage(vbLf & "Selected object is not a parcel area label... ")
                    ' The filter allows Parcel objects, not labels. The user picks a parcel and
                    ' its area labels are found from it, even though the prompt and reject message
                    ' speak of an area label.
                    Options.AddAllowedClass(GetType(Parcel), False)
                    If SetLabelStyleTP.SelectMultiple = True Then
                        Options.AllowNone = True
                    End If

                    Dim r As PromptEntityResult = Doc.Editor.GetEntity(Options)

                    If r.Status <> PromptStatus.OK Then
                        If r.Status = PromptStatus.None Then
                            Using fm As New ObjectSelection
                                Application.ShowModalDialog(fm)
                            End Using
                        Else
                            Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                            Exit Sub
                        End If
                    Else
                        SelObjIdColl.Add(r.ObjectId)
                    End If

                    If SelObjIdColl.Count > 0 Then
                        For Each ObjId As ObjectId In SelObjIdColl
                            ' The local is named Parcel like its type; inside this loop the name
                            ' refers to the variable.
                            Dim Parcel As Parcel = _
                                     TryCast(ObjId.GetObject(OpenMode.ForRead), Parcel)

                            ' The parcel supplies the ids of its area labels. Example: a picked
                            ' parcel with two area labels leads to two ApplyLabelStyle calls in
                            ' this pass, both with "Parcel Area".
                            Dim AreaLblCol As ObjectIdCollection = Parcel.GetAvailableParcelAreaLabelIds
                            ' A parcel with no area labels is not skipped; it triggers the message
                            ' and the restart below.
                            If AreaLblCol.Count > 0 Then
                                For Each areaId As ObjectId In AreaLblCol
                                    ' Each id from the parcel is cast to ParcelAreaLabel. The
                                    ' label id, not the parcel id, goes to ApplyLabelStyle.
                                    Dim plbl As ParcelAreaLabel = _
                                        TryCast(areaId.GetObject(OpenMode.ForRead), ParcelAreaLabel)
                                    ApplyLabelStyle(ObjectType, plbl.ObjectId, SetStyleNm)
                                Next
                            Else
                                ' The message goes to the command line through Ed, and then the
                                ' prompt is shown again.
                                Ed.WriteMessage(vbLf & "Selected parcel does not have " & _
                                                "any parcel area labels... ")
                                ' Jumping to parcelAreaStart leaves the Using block, so currentTrans
                                ' is disposed without the Commit below, and a new pass starts with
                                ' a fresh collection and a fresh transaction. One parcel without
                                ' area labels restarts the whole pass, even when parcels before it
                                ' in the list already went through ApplyLabelStyle.
                                GoTo parcelAreaStart
                            End If

                        Next
                        ' Reached only when every parcel in the collection had at least one area
                        ' label, since a parcel without one jumps back before this line.
                        currentTrans.Commit()
                    End If

                    ' The count here is of parcels, not labels. One picked parcel with three area
                    ' labels still gives Count = 1 and a new prompt.
                    If SelObjIdColl.Count = 1 Then
                        Continue Do
                    Else
                        Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                    End If

                End Using
                Exit Do
            Loop
        End If

        'PARCEL CURVE LABELS
        If ObjectType = "Parcel Curve" Then
            ' This loop is the same as the other segment branches; "Parcel Curve" is the text that
            ' marks it.
            Do

                SelObjIdColl = New ObjectIdCollection

                Using currentTrans As Transaction = _
                    HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    Dim Options As New PromptEntityOptions _
                        (vbLf & "Select Parcel Curve Label" & sMultiple & ": ")
                    Options.SetRejectMessage(vbLf & "Selected object is not a parcel curve label... ")
                    ' The filter does not check that the segment label belongs to a parcel. Any
                    ' GeneralSegmentLabel is accepted, the same as in the Curve branch.
                    Options.AddAllowedClass(GetType(GeneralSegmentLabel), False)
                    If SetLabelStyleTP.SelectMultiple = True Then
                        Options.AllowNone = True
                    End If

                    Dim r As PromptEntityResult = Doc.Editor.GetEntity(Options)

                    If r.Status <> PromptStatus.OK Then
                        If r.Status = PromptStatus.None Then
                            Using fm As New ObjectSelection
                                Application.ShowModalDialog(fm)
                            End Using
                        Else
                            Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                            Exit Sub
                        End If
                    Else
                        SelObjIdColl.Add(r.ObjectId)
                    End If

                    If SelObjIdColl.Count > 0 Then
                        For Each ObjId As ObjectId In SelObjIdColl
                            ' The label is opened only to take its ObjectId; its properties are
                            ' not read here.
                            Dim slbl As GeneralSegmentLabel = _
                                     TryCast(ObjId.GetObject(OpenMode.ForRead), GeneralSegmentLabel)

                            ApplyLabelStyle(ObjectType, slbl.ObjectId, SetStyleNm)
                        Next
                        currentTrans.Commit()
                    End If

                    If SelObjIdColl.Count = 1 Then
                        Continue Do
                    Else
                        Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                    End If

                End Using
                Exit Do
            Loop
        End If


        'PARCEL LINE LABELS
        If ObjectType = "Parcel Line" Then
            ' This loop is identical to the Parcel Curve branch except for the prompt text and the
            ' "Parcel Line" type text.
            Do

                SelObjIdColl = New ObjectIdCollection

                Using currentTrans As Transaction = _
                    HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    Dim Options As New PromptEntityOptions _
                        (vbLf & "Select Parcel Line Label" & sMultiple & ": ")
                    Options.SetRejectMessage(vbLf & "Selected object is not a parcel line label... ")
                    ' This is the fourth branch that allows GeneralSegmentLabel, so the prompt
                    ' accepts the same objects as the Curve, Line and Parcel Curve branches.
                    Options.AddAllowedClass(GetType(GeneralSegmentLabel), False)
                    If SetLabelStyleTP.SelectMultiple = True Then
                        Options.AllowNone = True
                    End If

                    Dim r As PromptEntityResult = Doc.Editor.GetEntity(Options)

                    If r.Status <> PromptStatus.OK Then
                        If r.Status = PromptStatus.None Then
                            Using fm As New ObjectSelection
                                Application.ShowModalDialog(fm)
                            End Using
                        Else
                            Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                            Exit Sub
                        End If
                    Else
                        SelObjIdColl.Add(r.ObjectId)
                    End If

                    If SelObjIdColl.Count > 0 Then
                        For Each ObjId As ObjectId In SelObjIdColl
                            ' As in the other segment branches, the cast target is
                            ' GeneralSegmentLabel and the result feeds only ApplyLabelStyle.
                            Dim slbl As GeneralSegmentLabel = _
                                     TryCast(ObjId.GetObject(OpenMode.ForRead), GeneralSegmentLabel)

                            ApplyLabelStyle(ObjectType, slbl.ObjectId, SetStyleNm)
                        Next
                        currentTrans.Commit()
                    End If

                    If SelObjIdColl.Count = 1 Then
                        Continue Do
                    Else
                        Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                    End If

                End Using
                Exit Do
            Loop
        End If


        'PIPE CROSS-SECTION LABELS
        If ObjectType = "Pipe Cross Section" Then
            ' Pipe cross section labels follow the same single-prompt loop.
            Do

                SelObjIdColl = New ObjectIdCollection

                Using currentTrans As Transaction = _
                    HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    Dim Options As New PromptEntityOptions _
                        (vbLf & "Select Pipe Cross Section Label" & sMultiple & ": ")
                    Options.SetRejectMessage(vbLf & "Selected object is not a pipe cross section label... ")
                    ' Only PipeSectionLabel objects and their subclasses pass this filter.
                    Options.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.PipeSectionLabel), False)
                    If SetLabelStyleTP.SelectMultiple = True Then
                        Options.AllowNone = True
                    End If

                    Dim r As PromptEntityResult = Doc.Editor.GetEntity(Options)

                    If r.Status <> PromptStatus.OK Then
                        If r.Status = PromptStatus.None Then
                            Using fm As New ObjectSelection
                                Application.ShowModalDialog(fm)
                            End Using
                        Else
                            Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                            Exit Sub
                        End If
                    Else
                        SelObjIdColl.Add(r.ObjectId)
                    End If

                    If SelObjIdColl.Count > 0 Then
                        For Each ObjId As ObjectId In SelObjIdColl
                            ' The cast must succeed for every id in the collection, since its
                            ' ObjectId is read on the next line.
                            Dim lbl As Autodesk.Civil.DatabaseServices.PipeSectionLabel = TryCast(ObjId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.PipeSectionLabel)
                            ApplyLabelStyle(ObjectType, lbl.ObjectId, SetStyleNm)
                        Next
                        currentTrans.Commit()
                    End If

                    If SelObjIdColl.Count = 1 Then
                        Continue Do
                    Else
                        Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                    End If

                End Using
                Exit Do
            Loop
        End If


        'PIPE PLAN/PROFILE LABELS
        If ObjectType = "Pipe Plan/Profile" Then
            ' This is the only branch that allows two classes, so one prompt accepts both pipe
            ' plan labels and pipe profile labels.
            Do

                SelObjIdColl = New ObjectIdCollection

                Using currentTrans As Transaction = _
                    HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    Dim Options As New PromptEntityOptions _
                        (vbLf & "Select Pipe Plan/Profile Label" & sMultiple & ": ")
                    Options.SetRejectMessage(vbLf & "Selected object is not a pipe plan/profile label... ")
                    Options.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.PipeLabel), False)
                    ' The second AddAllowedClass also comes after SetRejectMessage, and both
                    ' classes share the one reject message.
                    Options.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.PipeProfileLabel), False)
                    If SetLabelStyleTP.SelectMultiple = True Then
                        Options.AllowNone = True
                    End If

                    Dim r As PromptEntityResult = Doc.Editor.GetEntity(Options)

                    If r.Status <> PromptStatus.OK Then
                        If r.Status = PromptStatus.None Then
                            Using fm As New ObjectSelection
                                Application.ShowModalDialog(fm)
                            End Using
                        Else
                            Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                            Exit Sub
                        End If
                    Else
                        SelObjIdColl.Add(r.ObjectId)
                    End If

                    If SelObjIdColl.Count > 0 Then
                        For Each ObjId As ObjectId In SelObjIdColl
                            ' The object is opened as a plain Entity first, so its exact runtime
                            ' class can be tested before the typed cast.
                            Dim et As Autodesk.AutoCAD.DatabaseServices.Entity = TryCast(ObjId.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)

                            ' GetType Is compares exact runtime types, while the filter also
                            ' accepts subclasses. An object of a class derived from either label
                            ' type passes the prompt but matches neither test, so it gets no
                            ' ApplyLabelStyle call.
                            If et.GetType Is GetType(Autodesk.Civil.DatabaseServices.PipeLabel) Then
                                Dim Lbl As Autodesk.Civil.DatabaseServices.PipeLabel = TryCast(ObjId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.PipeLabel)
                                ApplyLabelStyle(ObjectType, Lbl.ObjectId, SetStyleNm)
                            End If

                            ' Both tests run for every id, but an object has one runtime type, so
                            ' each id gets at most one ApplyLabelStyle call, with the same "Pipe
                            ' Plan/Profile" text for either class.
                            If et.GetType Is GetType(Autodesk.Civil.DatabaseServices.PipeProfileLabel) Then
                                Dim lbl As Autodesk.Civil.DatabaseServices.PipeProfileLabel = TryCast(ObjId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.PipeProfileLabel)
                                ApplyLabelStyle(ObjectType, lbl.ObjectId, SetStyleNm)
                            End If


                        Next
                        ' The Commit runs even when no id matched either type test.
                        currentTrans.Commit()
                    End If

                    If SelObjIdColl.Count = 1 Then
                        Continue Do
                    Else
                        Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                    End If

                End Using
                Exit Do
            Loop
        End If


        'PROFILE VIEW DEPTH LABELS
        If ObjectType = "Profile View Depth" Then
            ' Profile view depth labels are handled with the same single-prompt loop.
            Do

                SelObjIdColl = New ObjectIdCollection

                Using currentTrans As Transaction = _
                    HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    Dim Options As New PromptEntityOptions _
                        (vbLf & "Select Profile View Depth Label" & sMultiple & ": ")
                    Options.SetRejectMessage(vbLf & "Selected object is not a profile view depth label... ")
                    ' Only ProfileViewDepthLabel objects and their subclasses can be picked.
                    Options.AddAllowedClass(GetType(ProfileViewDepthLabel), False)
                    If SetLabelStyleTP.SelectMultiple = True Then
                        Options.AllowNone = True
                    End If

                    Dim r As PromptEntityResult = Doc.Editor.GetEntity(Options)

                    If r.Status <> PromptStatus.OK Then
                        If r.Status = PromptStatus.None Then
                            Using fm As New ObjectSelection
                                Application.ShowModalDialog(fm)
                            End Using
                        Else
                            Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                            Exit Sub
                        End If
                    Else
                        SelObjIdColl.Add(r.ObjectId)
                    End If

                    If SelObjIdColl.Count > 0 Then
                        For Each ObjId As ObjectId In SelObjIdColl
                            ' Ids placed in the collection by the list dialog must also be
                            ' ProfileViewDepthLabel objects for this cast to succeed.
                            Dim lbl As ProfileViewDepthLabel = TryCast(ObjId.GetObject(OpenMode.ForRead), ProfileViewDepthLabel)
                            ApplyLabelStyle(ObjectType, lbl.ObjectId, SetStyleNm)
                        Next
                        currentTrans.Commit()
                    End If

                    If SelObjIdColl.Count = 1 Then
                        Continue Do
                    Else
                        Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                    End If

                End Using
                Exit Do
            Loop
        End If


        'PROFILE VIEW STATION/ELEVATION LABELS
        If ObjectType = "Profile View Station/Elevation" Then
            ' Station and elevation labels in profile views go through the same single-prompt
            ' loop.
            Do

                SelObjIdColl = New ObjectIdCollection

                Using currentTrans As Transaction = _
                    HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    Dim Options As New PromptEntityOptions _
                        (vbLf & "Select Profile View Station/Elevation Label" & sMultiple & ": ")
                    Options.SetRejectMessage(vbLf & "Selected object is not a profile view station/elevation label... ")
                    ' The filter class is StationElevationLabel, the same class the cast below
                    ' expects.
                    Options.AddAllowedClass(GetType(StationElevationLabel), False)
                    If SetLabelStyleTP.SelectMultiple = True Then
                        Options.AllowNone = True
                    End If

                    Dim r As PromptEntityResult = Doc.Editor.GetEntity(Options)

                    If r.Status <> PromptStatus.OK Then
                        If r.Status = PromptStatus.None Then
                            Using fm As New ObjectSelection
                                Application.ShowModalDialog(fm)
                            End Using
                        Else
                            Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                            Exit Sub
                        End If
                    Else
                        SelObjIdColl.Add(r.ObjectId)
                    End If

                    If SelObjIdColl.Count > 0 Then
                        For Each ObjId As ObjectId In SelObjIdColl
                            ' The "Profile View Station/Elevation" text goes to ApplyLabelStyle
                            ' unchanged, slash included.
                            Dim lbl As StationElevationLabel = TryCast(ObjId.GetObject(OpenMode.ForRead), StationElevationLabel)
                            ApplyLabelStyle(ObjectType, lbl.ObjectId, SetStyleNm)
                        Next
                        currentTrans.Commit()
                    End If

                    If SelObjIdColl.Count = 1 Then
                        Continue Do
                    Else
                        Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                    End If

                End Using
                Exit Do
            Loop
        End If


        'STRUCTURE PLAN LABELS
        If ObjectType = "Structure Plan" Then
            ' The three structure branches differ only in the label class and the ObjectType text.
            Do

                SelObjIdColl = New ObjectIdCollection

                Using currentTrans As Transaction = _
                    HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    Dim Options As New PromptEntityOptions _
                        (vbLf & "Select Structure Plan Label" & sMultiple & ": ")
                    Options.SetRejectMessage(vbLf & "Selected object is not a structure plan label... ")
                    ' StructureLabel is the class allowed for plan labels. The profile and section
                    ' branches below each allow their own class.
                    Options.AddAllowedClass(GetType(StructureLabel), False)
                    If SetLabelStyleTP.SelectMultiple = True Then
                        Options.AllowNone = True
                    End If

                    Dim r As PromptEntityResult = Doc.Editor.GetEntity(Options)

                    If r.Status <> PromptStatus.OK Then
                        If r.Status = PromptStatus.None Then
                            Using fm As New ObjectSelection
                                Application.ShowModalDialog(fm)
                            End Using
                        Else
                            Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                            Exit Sub
                        End If
                    Else
                        SelObjIdColl.Add(r.ObjectId)
                    End If

                    If SelObjIdColl.Count > 0 Then
                        For Each ObjId As ObjectId In SelObjIdColl
                            ' A picked id is always a StructureLabel because of the filter, but a
                            ' listed id is not checked before the cast.
                            Dim lbl As StructureLabel = TryCast(ObjId.GetObject(OpenMode.ForRead), StructureLabel)
                            ApplyLabelStyle(ObjectType, lbl.ObjectId, SetStyleNm)
                        Next
                        currentTrans.Commit()
                    End If

                    If SelObjIdColl.Count = 1 Then
                        Continue Do
                    Else
                        Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                    End If

                End Using
                Exit Do
            Loop
        End If


        'STRUCTURE PROFILE LABELS
        If ObjectType = "Structure Profile" Then
            ' Structure profile labels use the same loop, with StructureProfileLabel as the filter
            ' and cast class.
            Do

                SelObjIdColl = New ObjectIdCollection

                Using currentTrans As Transaction = _
                    HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    Dim Options As New PromptEntityOptions _
                        (vbLf & "Select Structure Profile Label" & sMultiple & ": ")
                    Options.SetRejectMessage(vbLf & "Selected object is not a structure profile label... ")
                    ' A plan label of a structure is rejected here, since only
                    ' StructureProfileLabel and its subclasses are allowed.
                    Options.AddAllowedClass(GetType(StructureProfileLabel), False)
                    If SetLabelStyleTP.SelectMultiple = True Then
                        Options.AllowNone = True
                    End If

                    Dim r As PromptEntityResult = Doc.Editor.GetEntity(Options)

                    If r.Status <> PromptStatus.OK Then
                        If r.Status = PromptStatus.None Then
                            Using fm As New ObjectSelection
                                Application.ShowModalDialog(fm)
                            End Using
                        Else
                            Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                            Exit Sub
                        End If
                    Else
                        SelObjIdColl.Add(r.ObjectId)
                    End If

                    If SelObjIdColl.Count > 0 Then
                        For Each ObjId As ObjectId In SelObjIdColl
                            ' The id is handed on with "Structure Profile", which keeps it apart
                            ' from the plan and section branches in ApplyLabelStyle.
                            Dim lbl As StructureProfileLabel = TryCast(ObjId.GetObject(OpenMode.ForRead), StructureProfileLabel)
                            ApplyLabelStyle(ObjectType, lbl.ObjectId, SetStyleNm)
                        Next
                        currentTrans.Commit()
                    End If

                    If SelObjIdColl.Count = 1 Then
                        Continue Do
                    Else
                        Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                    End If

                End Using
                Exit Do
            Loop
        End If


        'STRUCTURE SECTION LABELS
        If ObjectType = "Structure Section" Then
            ' Structure section labels use the same loop, with StructureSectionLabel as the filter
            ' and cast class.
            Do

                SelObjIdColl = New ObjectIdCollection

                Using currentTrans As Transaction = _
                    HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    Dim Options As New PromptEntityOptions _
                        (vbLf & "Select Structure Section Label" & sMultiple & ": ")
                    Options.SetRejectMessage(vbLf & "Selected object is not a structure section label... ")
                    ' Only StructureSectionLabel objects and their subclasses pass this filter.
                    Options.AddAllowedClass(GetType(StructureSectionLabel), False)
                    If SetLabelStyleTP.SelectMultiple = True Then
                        Options.AllowNone = True
                    End If

                    Dim r As PromptEntityResult = Doc.Editor.GetEntity(Options)

                    If r.Status <> PromptStatus.OK Then
                        If r.Status = PromptStatus.None Then
                            Using fm As New ObjectSelection
                                Application.ShowModalDialog(fm)
                            End Using
                        Else
                            Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                            Exit Sub
                        End If
                    Else
                        SelObjIdColl.Add(r.ObjectId)
                    End If

                    If SelObjIdColl.Count > 0 Then
                        For Each ObjId As ObjectId In SelObjIdColl
                            ' Casting to StructureSectionLabel follows the same rule as the other
                            ' branches: the id must name that class.
                            Dim lbl As StructureSectionLabel = TryCast(ObjId.GetObject(OpenMode.ForRead), StructureSectionLabel)
                            ApplyLabelStyle(ObjectType, lbl.ObjectId, SetStyleNm)
                        Next
                        currentTrans.Commit()
                    End If

                    If SelObjIdColl.Count = 1 Then
                        Continue Do
                    Else
                        Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                    End If

                End Using
                Exit Do
            Loop
        End If


        'SURFACE CONTOUR LABELS
        If ObjectType = "Surface Contour" Then
            ' Contour labels are picked as a label group, not as single labels.
            Do

                SelObjIdColl = New ObjectIdCollection

                Using currentTrans As Transaction = _
                    HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    Dim Options As New PromptEntityOptions _
                        (vbLf & "Select Surface Contour Label" & sMultiple & ": ")
                    Options.SetRejectMessage(vbLf & "Selected object is not a surface contour label... ")
                    ' The filter takes a SurfaceContourLabelGroup, so a pick selects the whole
                    ' group.
                    Options.AddAllowedClass(GetType(SurfaceContourLabelGroup), False)
                    If SetLabelStyleTP.SelectMultiple = True Then
                        Options.AllowNone = True
                    End If

                    Dim r As PromptEntityResult = Doc.Editor.GetEntity(Options)

                    If r.Status <> PromptStatus.OK Then
                        If r.Status = PromptStatus.None Then
                            Using fm As New ObjectSelection
                                Application.ShowModalDialog(fm)
                            End Using
                        Else
                            Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                            Exit Sub
                        End If
                    Else
                        SelObjIdColl.Add(r.ObjectId)
                    End If

                    If SelObjIdColl.Count > 0 Then
                        For Each ObjId As ObjectId In SelObjIdColl
                            ' The group's own id, not the ids of the labels inside it, is what
                            ' ApplyLabelStyle receives.
                            Dim lbl As SurfaceContourLabelGroup = TryCast(ObjId.GetObject(OpenMode.ForRead), SurfaceContourLabelGroup)
                            ApplyLabelStyle(ObjectType, lbl.ObjectId, SetStyleNm)
                        Next
                        currentTrans.Commit()
                    End If

                    If SelObjIdColl.Count = 1 Then
                        Continue Do
                    Else
                        Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                    End If

                End Using
                Exit Do
            Loop
        End If


        'SURFACE SLOPE LABELS
        If ObjectType = "Surface Slope" Then
            ' Surface slope labels go through the same single-prompt loop.
            Do

                SelObjIdColl = New ObjectIdCollection

                Using currentTrans As Transaction = _
                    HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    Dim Options As New PromptEntityOptions _
                        (vbLf & "Select Surface Slope Label" & sMultiple & ": ")
                    Options.SetRejectMessage(vbLf & "Selected object is not a surface slope label... ")
                    ' Only SurfaceSlopeLabel objects and their subclasses can be picked here.
                    Options.AddAllowedClass(GetType(SurfaceSlopeLabel), False)
                    If SetLabelStyleTP.SelectMultiple = True Then
                        Options.AllowNone = True
                    End If

                    Dim r As PromptEntityResult = Doc.Editor.GetEntity(Options)

                    If r.Status <> PromptStatus.OK Then
                        If r.Status = PromptStatus.None Then
                            Using fm As New ObjectSelection
                                Application.ShowModalDialog(fm)
                            End Using
                        Else
                            Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                            Exit Sub
                        End If
                    Else
                        SelObjIdColl.Add(r.ObjectId)
                    End If

                    If SelObjIdColl.Count > 0 Then
                        For Each ObjId As ObjectId In SelObjIdColl
                            ' The "Surface Slope" text and this class are what pair this branch
                            ' with its handling in ApplyLabelStyle.
                            Dim lbl As SurfaceSlopeLabel = TryCast(ObjId.GetObject(OpenMode.ForRead), SurfaceSlopeLabel)
                            ApplyLabelStyle(ObjectType, lbl.ObjectId, SetStyleNm)
                        Next
                        currentTrans.Commit()
                    End If

                    If SelObjIdColl.Count = 1 Then
                        Continue Do
                    Else
                        Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                    End If

                End Using
                Exit Do
            Loop
        End If


        'SURFACE SPOT ELEVATION LABELS
        If ObjectType = "Surface Spot Elevation" Then
            ' Spot elevation labels use the same loop, except for the way a cancel leaves it.
            Do

                SelObjIdColl = New ObjectIdCollection

                Using currentTrans As Transaction = _
                    HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    Dim Options As New PromptEntityOptions _
                        (vbLf & "Select Surface Spot Elevation Label" & sMultiple & ": ")
                    Options.SetRejectMessage(vbLf & "Selected object is not a surface spot elevation label... ")
                    ' Spot elevation labels are picked as SurfaceElevationLabel objects, and the
                    ' cast below uses the same class.
                    Options.AddAllowedClass(GetType(SurfaceElevationLabel), False)
                    If SetLabelStyleTP.SelectMultiple = True Then
                        Options.AllowNone = True
                    End If

                    Dim r As PromptEntityResult = Doc.Editor.GetEntity(Options)

                    If r.Status <> PromptStatus.OK Then
                        If r.Status = PromptStatus.None Then
                            Using fm As New ObjectSelection
                                Application.ShowModalDialog(fm)
                            End Using
                        Else
                            Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                            ' This is Exit Do rather than Exit Sub. It leaves the loop and
                            ' disposes the transaction, and the restore that follows the block
                            ' still runs, as would any code added after it.
                            Exit Do
                        End If
                    Else
                        SelObjIdColl.Add(r.ObjectId)
                    End If

                    If SelObjIdColl.Count > 0 Then
                        For Each ObjId As ObjectId In SelObjIdColl
                            ' As elsewhere, a listed id of another class gives Nothing here, and
                            ' the next line needs a real object.
                            Dim lbl As SurfaceElevationLabel = TryCast(ObjId.GetObject(OpenMode.ForRead), SurfaceElevationLabel)
                            ApplyLabelStyle(ObjectType, lbl.ObjectId, SetStyleNm)
                        Next
                        currentTrans.Commit()
                    End If

                    ' Count = 1 repeats the prompt here too. Only a cancel, an empty list or a
                    ' list of several ids leaves the loop.
                    If SelObjIdColl.Count = 1 Then
                        Continue Do
                    Else
                        Application.SetSystemVariable("SelectionPreview", OrigSelPreview)
                    End If

                End Using
                ' After this Exit Do, as after the cancel path of this branch, the restore
                ' following the If block runs once more.
                Exit Do
            Loop
        End If

        ' A type that matches none of the blocks above also gets the user's value back.
        Application.SetSystemVariable("SelectionPreview", OrigSelPreview)

    End Sub


End Class
