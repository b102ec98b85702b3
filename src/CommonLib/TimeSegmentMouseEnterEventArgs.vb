Namespace CommonLib
''' <summary>
''' Carries a time segment's (or time line's) own ToolTip, its text and the control the tip is
''' attached to, as PointMouseEnterEventArgs does for a chart point. OrderDisplayControl.ShowHint
''' joins them.
''' </summary>
Public Class TimeSegmentMouseEnterEventArgs
    Inherits PointMouseEnterEventArgs

    Public Sub New(ByVal toolTip As ToolTip, ByVal strToolTipText As String, ByVal ctlToolTipControl As System.Windows.Forms.Control)
        MyBase.New(toolTip, strToolTipText, ctlToolTipControl)
    End Sub
End Class
End Namespace
