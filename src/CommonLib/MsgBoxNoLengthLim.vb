Imports VicoLib

Namespace CommonLib
Public Class MsgBoxNoLengthLim
    Inherits VicoForm

    ''' <summary>
    ''' The text goes into a read-only rich text box, so long messages scroll instead of being cut.
    ''' </summary>
    Public Sub New(ByVal strInfo As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.RiTxtBx_Details.Text = strInfo
    End Sub
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

End Class
End Namespace
