' Part of the GeneralControls class that holds one collection of AutoCAD object IDs, shared across
' the whole class.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports MidaNix.TagCreationCollectionEditor
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.AutoCAD.LayerManager
Imports Autodesk.Civil.DatabaseServices

Partial Public Class GeneralControls

    ''' <summary>
    ''' It starts as Nothing, so code must assign it or check it for Nothing before using it.
    ''' </summary>
    Public Shared SelObjIdColl As ObjectIdCollection = Nothing

End Class
