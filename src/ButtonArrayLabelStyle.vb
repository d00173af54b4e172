''' <summary>
''' The style buttons of the Label Styles panel, laid out as ButtonArrayObjectStyle lays them. A
''' click gives the panel's current label type the style named on the button.
''' </summary>
Public Class ButtonArrayLabelStyle
    Inherits ButtonArrayObjectStyle

    Public Sub New(ByVal host As GroupBox)
        MyBase.New(host)
    End Sub

    Protected Overrides Sub ClickHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        GeneralControls.SetLabelStyle(HostGroupBox, SetLabelStyleTP.currObject, CType(sender, Button).Text)
    End Sub
End Class
