Imports System.Collections.ObjectModel
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsSystem
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports System.Collections.Generic
Imports App = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application

Partial Public Class GeneralControls

#Region "Set Object Style"
    'set object style
    Public Shared Sub SetObjectStyle(host As GroupBox, ObjectType As String, SetStyleNm As String)
        Dim doc As Document = App.DocumentManager.MdiActiveDocument
        Dim cSelectionPreviewVar As Integer
        Dim oPost As String
        ' The user's own SelectionPreview value is kept here so it can be put back; every way out
        ' of the method below, short of an exception, restores it before leaving.
        cSelectionPreviewVar = App.GetSystemVariable("SelectionPreview")
        ' The value 2 turns on hover highlighting while a command is asking for a pick, so the
        ' user sees which object will be taken before clicking.
        App.SetSystemVariable("SelectionPreview", 2)

        'get system variable for selection preview
        'turn on selection preview so the user can see which object is going to be selected

        oPost = Nothing

        ' The list hint is added only when list selection is on; otherwise oPost stays Nothing,
        ' which the & operator joins as no text.
        If SetObjectStyleTP.SelectMultiple = True Then
            oPost = " (or right click to select from list)"
        End If

        'if user selected ALIGNMENT
        If ObjectType = "Alignments" Then
            ' Each pass runs one prompt in its own transaction. Passes repeat only through
            ' Continue Do; Exit Sub on a cancelled prompt and the Exit Do at the bottom are the
            ' only ways out. Styles committed in earlier passes stay even if the user cancels a
            ' later prompt.
            Do
                'create new objectIdCollection
                SelObjIdColl = New ObjectIdCollection
                'create a new transaction
                Using tx As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                    'prompt user to select an alignment in drawing or from list
                    Dim alignOp As New PromptEntityOptions(vbLf & "Select Alignment" & oPost & ": ")
                    ' The reject message has to be set before AddAllowedClass, as the AutoCAD API
                    ' requires. Passing False also accepts classes derived from Alignment, not
                    ' just the exact type.
                    alignOp.SetRejectMessage(vbLf & "Selected object is not an alignment... ")
                    alignOp.AddAllowedClass(GetType(Alignment), False)
                    ' AllowNone is what lets Enter or a right click end the prompt with status
                    ' None instead of a pick, so the list path below is reachable only when
                    ' SelectMultiple is on.
                    If SetObjectStyleTP.SelectMultiple = True Then
                        alignOp.AllowNone = True
                    End If
                    Dim alignOr As PromptEntityResult = doc.Editor.GetEntity(alignOp)

                    Select Case alignOr.Status
                        Case PromptStatus.None 'user wants to select from list
                            ' The dialog is modal, so the code waits here until it closes. The
                            ' jump below skips the Add, leaving the collection with only what
                            ' SelObjIdColl holds once the dialog has closed. If it holds nothing,
                            ' nothing is styled and the command ends.
                            Using form As New ObjectSelection
                                AcadApp.ShowModalDialog(form)
                            End Using
                            GoTo alignSkip
                        Case PromptStatus.OK 'user selected an object
                        ' Any other status, such as Escape, ends the whole command. Leaving the
                        ' Using disposes this pass's transaction without a commit, so nothing from
                        ' this pass is saved.
                        Case Else
                            App.SetSystemVariable("SelectionPreview", cSelectionPreviewVar)
                            Exit Sub
                    End Select

                    'add object to collection
                    SelObjIdColl.Add(alignOr.ObjectId)
alignSkip:

                    'if you have object then apply style to it
                    If SelObjIdColl.Count > 0 Then
                        For Each AlignID As ObjectId In SelObjIdColl
                            'get object
                            Dim align = TryCast(AlignID.GetObject(OpenMode.ForRead), Alignment)
                            'apply style
                            ApplyObjectStyle(ObjectType, AlignID, SetStyleNm)
                        Next
                        ' The commit is reached only when at least one id was passed on; a pass
                        ' with an empty collection disposes its transaction uncommitted.
                        tx.Commit()
                    End If

                    'if a single object was styled then prompt for the next one
                    If SelObjIdColl.Count = 1 Then
                        ' One id means a single pick or a one-item list, so the prompt comes back
                        ' for the next object. Continue Do leaves the Using first, so the next
                        ' pass gets a fresh transaction.
                        Continue Do
                    End If

                    ' Reached only when the pass had zero or several ids, which ends the command,
                    ' so the user's preview setting goes back here.
                    App.SetSystemVariable("SelectionPreview", cSelectionPreviewVar)
                End Using

                ' The Do exists only so Continue Do can repeat the prompt; any pass that gets this
                ' far leaves the loop.
                Exit Do
            Loop
        End If

        'if user selected FEATURE LINE
        If ObjectType = "Feature Lines" Then
            ' Same pass structure as the alignment loop: it repeats after a single pick and ends
            ' on a cancelled prompt or on a list choice with zero or several objects.
            Do
                'create new objectIdCollection
                SelObjIdColl = New ObjectIdCollection

                'create a new transaction
                Using tx As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    'prompt user to select a feature line
                    Dim lineOp As New PromptEntityOptions(vbLf & "Select Feature Line" & oPost & ": ")
                    lineOp.SetRejectMessage(vbLf & "Selected object is not a feature line... ")
                    ' The reject message was set first as the API requires; False also accepts
                    ' types derived from FeatureLine.
                    lineOp.AddAllowedClass(GetType(FeatureLine), False)
                    If SetObjectStyleTP.SelectMultiple = True Then
                        ' Without AllowNone the status None never comes back, and the list dialog
                        ' below cannot open.
                        lineOp.AllowNone = True
                    End If
                    Dim lineOr As PromptEntityResult = doc.Editor.GetEntity(lineOp)

                    Select Case lineOr.Status
                        Case PromptStatus.None 'user wants to select from list
                            Using form As New ObjectSelection
                                AcadApp.ShowModalDialog(form)
                            End Using

                            ' Skips the Add, so only ids already in SelObjIdColl after the dialog
                            ' are styled.
                            GoTo lineSkip
                        Case PromptStatus.OK 'user selected an object
                        Case Else
                            ' An uncommitted transaction is disposed on the way out, so only
                            ' earlier passes keep their styles.
                            App.SetSystemVariable("SelectionPreview", cSelectionPreviewVar)
                            Exit Sub
                    End Select

                    'add object to collection
                    SelObjIdColl.Add(lineOr.ObjectId)
lineSkip:

                    'if you have object then apply style to it
                    If SelObjIdColl.Count > 0 Then
                        For Each LineID As ObjectId In SelObjIdColl
                            'get object
                            Dim line = TryCast(LineID.GetObject(OpenMode.ForRead), FeatureLine)
                            'apply style
                            ApplyObjectStyle(ObjectType, LineID, SetStyleNm)
                        Next
                        tx.Commit()
                    End If

                    'if a single object was styled then prompt for the next one
                    If SelObjIdColl.Count = 1 Then
                        ' A single id repeats the prompt in a new transaction.
                        Continue Do
                    End If

                    App.SetSystemVariable("SelectionPreview", cSelectionPreviewVar)
                End Using

                Exit Do
            Loop
        End If

        'if user selected PARCEL
        If ObjectType = "Parcels" Then
            ' Same pass structure as the alignment loop, for parcels.
            Do
                'create new objectIdCollection
                SelObjIdColl = New ObjectIdCollection

                'create a new transaction
                Using tx As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    'prompt user to select a parcel
                    Dim parcelOp As New PromptEntityOptions(vbLf & "Select Parcel" & oPost & ": ")
                    parcelOp.SetRejectMessage(vbLf & "Selected object is not a parcel... ")
                    ' False also accepts types derived from Parcel; the reject message must
                    ' already be set.
                    parcelOp.AddAllowedClass(GetType(Parcel), False)
                    If SetObjectStyleTP.SelectMultiple = True Then
                        parcelOp.AllowNone = True
                    End If
                    Dim parcelOr As PromptEntityResult = doc.Editor.GetEntity(parcelOp)

                    Select Case parcelOr.Status
                        Case PromptStatus.None 'user wants to select from list
                            Using form As New ObjectSelection
                                AcadApp.ShowModalDialog(form)
                            End Using

                            ' Skips the Add; the collection holds only what SelObjIdColl has after
                            ' the dialog.
                            GoTo parcelSkip
                        Case PromptStatus.OK 'user selected an object
                        Case Else
                            ' Ends the command; this pass's transaction is disposed without a
                            ' commit.
                            App.SetSystemVariable("SelectionPreview", cSelectionPreviewVar)
                            Exit Sub
                    End Select

                    'add object to collection
                    SelObjIdColl.Add(parcelOr.ObjectId)
parcelSkip:

                    'if you have object then apply style to it
                    If SelObjIdColl.Count > 0 Then
                        For Each parcelID As ObjectId In SelObjIdColl
                            'get object
                            Dim parcelObj = TryCast(parcelID.GetObject(OpenMode.ForRead), Parcel)
                            'apply style
                            ApplyObjectStyle(ObjectType, parcelID, SetStyleNm)
                        Next
                        tx.Commit()
                    End If

                    'if a single object was styled then prompt for the next one
                    If SelObjIdColl.Count = 1 Then
                        ' A single id repeats the prompt in a new transaction.
                        Continue Do
                    End If

                    App.SetSystemVariable("SelectionPreview", cSelectionPreviewVar)
                End Using

                Exit Do
            Loop
        End If

        'if user selected PIPE
        If ObjectType = "Pipes" Then
            ' Same pass structure as the alignment loop, for pipes.
            Do
                'create new objectIdCollection
                SelObjIdColl = New ObjectIdCollection

                'create a new transaction
                Using tx As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    'prompt user to select a pipe
                    Dim pipeOp As New PromptEntityOptions(vbLf & "Select Pipe" & oPost & ": ")
                    pipeOp.SetRejectMessage(vbLf & "Selected object is not a pipe... ")
                    ' False also accepts types derived from Pipe; the reject message must already
                    ' be set.
                    pipeOp.AddAllowedClass(GetType(Pipe), False)
                    If SetObjectStyleTP.SelectMultiple = True Then
                        pipeOp.AllowNone = True
                    End If
                    Dim pipeOr As PromptEntityResult = doc.Editor.GetEntity(pipeOp)

                    Select Case pipeOr.Status
                        Case PromptStatus.None 'user wants to select from list
                            Using form As New ObjectSelection
                                AcadApp.ShowModalDialog(form)
                            End Using

                            ' Skips the Add; the collection holds only what SelObjIdColl has after
                            ' the dialog.
                            GoTo pipeSkip
                        Case PromptStatus.OK 'user selected an object
                        Case Else
                            ' Ends the command; this pass's transaction is disposed without a
                            ' commit.
                            App.SetSystemVariable("SelectionPreview", cSelectionPreviewVar)
                            Exit Sub
                    End Select

                    'add object to collection
                    SelObjIdColl.Add(pipeOr.ObjectId)
pipeSkip:

                    'if you have object then apply style to it
                    If SelObjIdColl.Count > 0 Then
                        For Each pipeID As ObjectId In SelObjIdColl
                            'get object
                            Dim pipeObj = TryCast(pipeID.GetObject(OpenMode.ForRead), Pipe)
                            'apply style
                            ApplyObjectStyle(ObjectType, pipeID, SetStyleNm)
                        Next
                        tx.Commit()
                    End If

                    'if a single object was styled then prompt for the next one
                    If SelObjIdColl.Count = 1 Then
                        ' A single id repeats the prompt in a new transaction.
                        Continue Do
                    End If

                    App.SetSystemVariable("SelectionPreview", cSelectionPreviewVar)
                End Using

                Exit Do
            Loop
        End If

        'if user selected PROFILE
        If ObjectType = "Profiles" Then
            ' Same pass structure as the alignment loop, for profiles.
            Do
                'create new objectIdCollection
                SelObjIdColl = New ObjectIdCollection

                'create a new transaction
                Using tx As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    'prompt user to select a profile
                    Dim profileOp As New PromptEntityOptions(vbLf & "Select Profile" & oPost & ": ")
                    profileOp.SetRejectMessage(vbLf & "Selected object is not a profile... ")
                    ' False also accepts types derived from Profile; the reject message must
                    ' already be set.
                    profileOp.AddAllowedClass(GetType(Profile), False)
                    If SetObjectStyleTP.SelectMultiple = True Then
                        profileOp.AllowNone = True
                    End If
                    Dim profileOr As PromptEntityResult = doc.Editor.GetEntity(profileOp)

                    Select Case profileOr.Status
                        Case PromptStatus.None 'user wants to select from list
                            Using form As New ObjectSelection
                                AcadApp.ShowModalDialog(form)
                            End Using

                            ' Skips the Add; the collection holds only what SelObjIdColl has after
                            ' the dialog.
                            GoTo profileSkip
                        Case PromptStatus.OK 'user selected an object
                        Case Else
                            ' Ends the command; this pass's transaction is disposed without a
                            ' commit.
                            App.SetSystemVariable("SelectionPreview", cSelectionPreviewVar)
                            Exit Sub
                    End Select

                    'add object to collection
                    SelObjIdColl.Add(profileOr.ObjectId)
profileSkip:

                    'if you have object then apply style to it
                    If SelObjIdColl.Count > 0 Then
                        For Each profileID As ObjectId In SelObjIdColl
                            'get object
                            Dim prof = TryCast(profileID.GetObject(OpenMode.ForRead), Profile)
                            'apply style
                            ApplyObjectStyle(ObjectType, profileID, SetStyleNm)
                        Next
                        tx.Commit()
                    End If

                    'if a single object was styled then prompt for the next one
                    If SelObjIdColl.Count = 1 Then
                        ' A single id repeats the prompt in a new transaction.
                        Continue Do
                    End If

                    App.SetSystemVariable("SelectionPreview", cSelectionPreviewVar)
                End Using

                Exit Do
            Loop
        End If

        'if user selected PROFILE VIEW
        If ObjectType = "Profile Views" Then
            ' Same pass structure as the alignment loop, for profile views.
            Do
                'create new objectIdCollection
                SelObjIdColl = New ObjectIdCollection

                'create a new transaction
                Using tx As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    'prompt user to select a profile view
                    Dim profileViewOp As New PromptEntityOptions(vbLf & "Select Profile View" & oPost & ": ")
                    profileViewOp.SetRejectMessage(vbLf & "Selected object is not a profile view... ")
                    ' False also accepts types derived from ProfileView; the reject message must
                    ' already be set.
                    profileViewOp.AddAllowedClass(GetType(ProfileView), False)
                    If SetObjectStyleTP.SelectMultiple = True Then
                        profileViewOp.AllowNone = True
                    End If
                    Dim profileViewOr As PromptEntityResult = doc.Editor.GetEntity(profileViewOp)

                    Select Case profileViewOr.Status
                        Case PromptStatus.None 'user wants to select from list
                            Using form As New ObjectSelection
                                AcadApp.ShowModalDialog(form)
                            End Using

                            ' Skips the Add; the collection holds only what SelObjIdColl has after
                            ' the dialog.
                            GoTo profileViewSkip
                        Case PromptStatus.OK 'user selected an object
                        Case Else
                            ' Ends the command; this pass's transaction is disposed without a
                            ' commit.
                            App.SetSystemVariable("SelectionPreview", cSelectionPreviewVar)
                            Exit Sub
                    End Select

                    'add object to collection
                    SelObjIdColl.Add(profileViewOr.ObjectId)
profileViewSkip:
                    'if you have object then apply style to it
                    If SelObjIdColl.Count > 0 Then
                        For Each profileViewID As ObjectId In SelObjIdColl
                            'get object
                            Dim proV = TryCast(profileViewID.GetObject(OpenMode.ForRead), ProfileView)
                            'apply style
                            ApplyObjectStyle(ObjectType, profileViewID, SetStyleNm)
                        Next
                        tx.Commit()
                    End If

                    'if a single object was styled then prompt for the next one
                    If SelObjIdColl.Count = 1 Then
                        ' A single id repeats the prompt in a new transaction.
                        Continue Do
                    End If

                    App.SetSystemVariable("SelectionPreview", cSelectionPreviewVar)
                End Using

                Exit Do
            Loop
        End If

        'if user selected SECTION
        If ObjectType = "Sections" Then
            ' Same pass structure as the alignment loop, for sections.
            Do
                'create new objectIdCollection
                SelObjIdColl = New ObjectIdCollection

                'create a new transaction
                Using tx As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    'prompt user to select a section
                    Dim sectionOp As New PromptEntityOptions(vbLf & "Select Section" & oPost & ": ")
                    sectionOp.SetRejectMessage(vbLf & "Selected object is not a section... ")
                    ' The full name is needed because AutoCAD's DatabaseServices, also imported,
                    ' has its own Section class. False also accepts derived types.
                    sectionOp.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.Section), False)
                    If SetObjectStyleTP.SelectMultiple = True Then
                        sectionOp.AllowNone = True
                    End If
                    Dim sectionOr As PromptEntityResult = doc.Editor.GetEntity(sectionOp)

                    Select Case sectionOr.Status
                        Case PromptStatus.None 'user wants to select from list
                            Using form As New ObjectSelection
                                AcadApp.ShowModalDialog(form)
                            End Using
                            ' Skips the Add; the collection holds only what SelObjIdColl has after
                            ' the dialog.
                            GoTo sectionSkip
                        Case PromptStatus.OK 'user selected an object
                        Case Else
                            ' Ends the command; this pass's transaction is disposed without a
                            ' commit.
                            App.SetSystemVariable("SelectionPreview", cSelectionPreviewVar)
                            Exit Sub
                    End Select

                    'add object to collection
                    SelObjIdColl.Add(sectionOr.ObjectId)
sectionSkip:

                    'if you have object then apply style to it
                    If SelObjIdColl.Count > 0 Then
                        For Each sectionID As ObjectId In SelObjIdColl
                            'get object
                            Dim sect = TryCast(sectionID.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Section)
                            'apply style
                            ApplyObjectStyle(ObjectType, sectionID, SetStyleNm)
                        Next
                        tx.Commit()
                    End If

                    'if a single object was styled then prompt for the next one
                    If SelObjIdColl.Count = 1 Then
                        ' A single id repeats the prompt in a new transaction.
                        Continue Do
                    End If

                    App.SetSystemVariable("SelectionPreview", cSelectionPreviewVar)
                End Using

                Exit Do
            Loop
        End If

        'if user selected SECTION VIEW
        If ObjectType = "Section Views" Then
            ' Same pass structure as the alignment loop, for section views.
            Do
                'create new objectIdCollection
                SelObjIdColl = New ObjectIdCollection

                'create a new transaction
                Using tx As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    'prompt user to select a section view
                    Dim sectionViewOp As New PromptEntityOptions(vbLf & "Select Section View" & oPost & ": ")
                    sectionViewOp.SetRejectMessage(vbLf & "Selected object is not a section view... ")
                    ' False also accepts types derived from SectionView; the reject message must
                    ' already be set.
                    sectionViewOp.AddAllowedClass(GetType(SectionView), False)
                    If SetObjectStyleTP.SelectMultiple = True Then
                        sectionViewOp.AllowNone = True
                    End If
                    Dim sectionViewOr As PromptEntityResult = doc.Editor.GetEntity(sectionViewOp)

                    Select Case sectionViewOr.Status
                        Case PromptStatus.None 'user wants to select from list
                            Using form As New ObjectSelection
                                AcadApp.ShowModalDialog(form)
                            End Using

                            ' Skips the Add; the collection holds only what SelObjIdColl has after
                            ' the dialog.
                            GoTo sectionViewSkip
                        Case PromptStatus.OK 'user selected an object
                        Case Else
                            ' Ends the command; this pass's transaction is disposed without a
                            ' commit.
                            App.SetSystemVariable("SelectionPreview", cSelectionPreviewVar)
                            Exit Sub
                    End Select

                    'add object to collection
                    SelObjIdColl.Add(sectionViewOr.ObjectId)
sectionViewSkip:

                    'if you have object then apply style to it
                    If SelObjIdColl.Count > 0 Then
                        For Each sectionViewID As ObjectId In SelObjIdColl
                            'get object
                            Dim sectV = TryCast(sectionViewID.GetObject(OpenMode.ForRead), SectionView)
                            'apply style
                            ApplyObjectStyle(ObjectType, sectionViewID, SetStyleNm)
                        Next
                        tx.Commit()
                    End If

                    'if a single object was styled then prompt for the next one
                    If SelObjIdColl.Count = 1 Then
                        ' A single id repeats the prompt in a new transaction.
                        Continue Do
                    End If

                    App.SetSystemVariable("SelectionPreview", cSelectionPreviewVar)
                End Using

                Exit Do
            Loop
        End If

        'if user selected STRUCTURE
        If ObjectType = "Structures" Then
            ' Same pass structure as the alignment loop, for structures.
            Do
                'create new objectIdCollection
                SelObjIdColl = New ObjectIdCollection

                'create a new transaction
                Using tx As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    'prompt user to select a structure
                    Dim structureOp As New PromptEntityOptions(vbLf & "Select Structure" & oPost & ": ")
                    structureOp.SetRejectMessage(vbLf & "Selected object is not a structure... ")
                    ' Structure is a Visual Basic keyword, so the type name needs brackets. False
                    ' also accepts derived types.
                    structureOp.AddAllowedClass(GetType([Structure]), False)
                    If SetObjectStyleTP.SelectMultiple = True Then
                        structureOp.AllowNone = True
                    End If
                    Dim structureOr As PromptEntityResult = doc.Editor.GetEntity(structureOp)

                    Select Case structureOr.Status
                        Case PromptStatus.None 'user wants to select from list
                            Using form As New ObjectSelection
                                AcadApp.ShowModalDialog(form)
                            End Using

                            ' Skips the Add; the collection holds only what SelObjIdColl has after
                            ' the dialog.
                            GoTo structureSkip
                        Case PromptStatus.OK 'user selected an object
                        Case Else
                            ' Ends the command; this pass's transaction is disposed without a
                            ' commit.
                            App.SetSystemVariable("SelectionPreview", cSelectionPreviewVar)
                            Exit Sub
                    End Select

                    'add object to collection
                    SelObjIdColl.Add(structureOr.ObjectId)
structureSkip:

                    'if you have object then apply style to it
                    If SelObjIdColl.Count > 0 Then
                        For Each structID As ObjectId In SelObjIdColl
                            'get object
                            Dim struct = TryCast(structID.GetObject(OpenMode.ForRead), [Structure])
                            'apply style
                            ApplyObjectStyle(ObjectType, structID, SetStyleNm)
                        Next
                        tx.Commit()
                    End If

                    'if a single object was styled then prompt for the next one
                    If SelObjIdColl.Count = 1 Then
                        ' A single id repeats the prompt in a new transaction.
                        Continue Do
                    End If

                    App.SetSystemVariable("SelectionPreview", cSelectionPreviewVar)
                End Using

                Exit Do
            Loop
        End If

        'if user selected SURFACE
        If ObjectType = "Surfaces" Then
            ' Same pass structure as the alignment loop, for surfaces.
            Do
                'create new objectIdCollection
                SelObjIdColl = New ObjectIdCollection

                'create a new transaction
                Using tx As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                    'prompt user to select a surface
                    Dim surfaceOp As New PromptEntityOptions(vbLf & "Select Surface" & oPost & ": ")
                    surfaceOp.SetRejectMessage(vbLf & "Selected object is not a surface... ")
                    ' The full name is needed because AutoCAD's DatabaseServices, also imported,
                    ' has its own Surface class. False also accepts derived surface types.
                    surfaceOp.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.Surface), False)
                    If SetObjectStyleTP.SelectMultiple = True Then
                        surfaceOp.AllowNone = True
                    End If
                    Dim surfaceOr As PromptEntityResult = doc.Editor.GetEntity(surfaceOp)

                    Select Case surfaceOr.Status
                        Case PromptStatus.None 'user wants to select from list
                            Using form As New ObjectSelection
                                AcadApp.ShowModalDialog(form)
                            End Using
                            ' Skips the Add; the collection holds only what SelObjIdColl has after
                            ' the dialog.
                            GoTo surfaceSkip
                        Case PromptStatus.OK 'user selected an object
                        Case Else
                            ' Ends the command; this pass's transaction is disposed without a
                            ' commit.
                            App.SetSystemVariable("SelectionPreview", cSelectionPreviewVar)
                            Exit Sub
                    End Select

                    'add object to collection
                    SelObjIdColl.Add(surfaceOr.ObjectId)
surfaceSkip:

                    'if you have object then apply style to it
                    If SelObjIdColl.Count > 0 Then
                        For Each surfaceID As ObjectId In SelObjIdColl
                            'get object
                            Dim surfaceObj = TryCast(surfaceID.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
                            'apply style
                            ApplyObjectStyle(ObjectType, surfaceID, SetStyleNm)
                        Next
                        tx.Commit()
                    End If

                    'if a single object was styled then prompt for the next one
                    If SelObjIdColl.Count = 1 Then
                        ' A single id repeats the prompt in a new transaction.
                        Continue Do
                    End If

                    App.SetSystemVariable("SelectionPreview", cSelectionPreviewVar)
                End Using

                Exit Do
            Loop
        End If

        ' A type that matches none of the branches above also gets the user's value back.
        App.SetSystemVariable("SelectionPreview", cSelectionPreviewVar)

    End Sub
#End Region
End Class
