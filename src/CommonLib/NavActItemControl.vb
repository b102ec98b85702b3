Namespace CommonLib
''' <summary>
''' TreeBarItem's act list: the act item controls put into it, stacked from the top. It opens to
''' the height of its items with ShowControl and closes to nothing with HideControl.
''' </summary>
Public Class NavActItemControl
    Inherits UserControl

    Public Sub ShowControl()
        Dim nBottom As Integer = 0
        For Each ctl As Control In Me.Controls
            nBottom = Math.Max(nBottom, ctl.Bottom)
        Next
        Me.Height = nBottom + Me.Padding.Bottom
        Me.Visible = True
    End Sub

    Public Sub HideControl()
        Me.Height = 0
    End Sub
End Class

''' <summary>
''' 导航活动项点击事件参数
''' </summary>
Public Class NavActItemClickEventArgs
    Inherits EventArgs
End Class

''' <summary>
''' 导航活动项鼠标进入事件参数
''' </summary>
Public Class NavActItemMouseEnterEventArgs
    Inherits EventArgs
End Class
End Namespace
