Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows

''' <summary>
''' The plug-in's start: the MIDANIX command opens the Object Styles and Label Styles panels in one
''' palette set, and each drawing activated after that reaches both panels through Variable.
''' </summary>
Public Class Commands

    Private Shared DocumentEventsHooked As Boolean = False

    <CommandMethod("MIDANIX")>
    Public Sub ShowPalettes()
        If Not DocumentEventsHooked Then
            AddHandler Application.DocumentManager.DocumentActivated, AddressOf DocumentActivated
            DocumentEventsHooked = True
        End If

        Dim ps As New PaletteSet("MidaNix")
        ps.Add("Object Styles", New SetObjectStyleTP)
        ps.Add("Label Styles", New SetLabelStyleTP)
        ps.Visible = True
    End Sub

    Private Shared Sub DocumentActivated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        SetObjectStyleTP.Variable = e.Document.GetHashCode()
        SetLabelStyleTP.Variable = e.Document.GetHashCode()
    End Sub

End Class
