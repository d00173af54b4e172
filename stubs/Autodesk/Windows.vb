' Stand-in for the Civil 3D/AutoCAD API: command registration and the palette window.
Imports System.Windows.Forms

Namespace Autodesk.AutoCAD.Runtime

    ''' <summary>Marks a method as the command of that name, which the host calls.</summary>
    <AttributeUsage(AttributeTargets.Method)>
    Public Class CommandMethodAttribute
        Inherits Attribute

        Public ReadOnly Property GlobalName As String

        Public Sub New(ByVal globalName As String)
            Me.GlobalName = globalName
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Windows

    ''' <summary>A plain window holding each added control on a tab under its name.</summary>
    Public Class PaletteSet
        Inherits Form

        Private ReadOnly Tabs As New TabControl With {.Dock = DockStyle.Fill}

        Public Sub New(ByVal name As String)
            Text = name
            ClientSize = New System.Drawing.Size(240, 600)
            Controls.Add(Tabs)
        End Sub

        Public Sub Add(ByVal name As String, ByVal control As Control)
            Dim page As New TabPage(name) With {.Name = name, .AutoScroll = True}
            control.Dock = DockStyle.Fill
            page.Controls.Add(control)
            Tabs.TabPages.Add(page)
        End Sub

        ''' <summary>Every palette is loaded once the set is shown, as the host loads them.</summary>
        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            For i As Integer = Tabs.TabCount - 1 To 0 Step -1
                Tabs.SelectedIndex = i
            Next
        End Sub
    End Class

End Namespace
