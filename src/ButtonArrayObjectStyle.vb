''' <summary>
''' The style buttons of the Object Styles panel, stacked down its group box, 23 px high and 8 px
''' apart. A click gives the panel's current object type the style named on the button.
''' </summary>
Public Class ButtonArrayObjectStyle
    Inherits System.Collections.CollectionBase

    Protected ReadOnly HostGroupBox As GroupBox

    Public Sub New(ByVal host As GroupBox)
        HostGroupBox = host
    End Sub

    Public Function AddNewButton(ByVal styleName As String) As Button
        Dim aButton As New Button()
        Me.List.Add(aButton)
        HostGroupBox.Controls.Add(aButton)
        aButton.Location = New System.Drawing.Point(8, 18 + (Count - 1) * (23 + 8))
        aButton.Size = New System.Drawing.Size(215, 23)
        aButton.Text = styleName
        AddHandler aButton.Click, AddressOf ClickHandler
        Return aButton
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Button
        Get
            Return CType(Me.List.Item(Index), Button)
        End Get
    End Property

    Protected Overridable Sub ClickHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        GeneralControls.SetObjectStyle(HostGroupBox, SetObjectStyleTP.currObject, CType(sender, Button).Text)
    End Sub
End Class
