Namespace CommonLib
''' <summary>
''' Carries a time segment's (or time line's) own ToolTip, its text and the control the tip is
''' attached to. OrderDisplayControl.ShowHint joins them.
''' </summary>
Public Class TimeSegmentMouseEnterEventArgs
    Inherits EventArgs

    Private m_toolTip As ToolTip
    Private m_ctlControl As System.Windows.Forms.Control
    Private m_strToolTipText As String

    Public Property ToopTip() As ToolTip
        Get
            Return m_toolTip
        End Get
        Set(ByVal value As ToolTip)
            m_toolTip = value
        End Set
    End Property

    Public Property Control() As System.Windows.Forms.Control
        Get
            Return m_ctlControl
        End Get
        Set(ByVal value As System.Windows.Forms.Control)
            m_ctlControl = value
        End Set
    End Property

    Public Property ToolTipText() As String
        Get
            Return m_strToolTipText
        End Get
        Set(ByVal value As String)
            m_strToolTipText = value
        End Set
    End Property

    Public Sub New(ByVal toolTip As ToolTip, ByVal strToolTipText As String, ByVal ctlToolTipControl As System.Windows.Forms.Control)
        m_toolTip = toolTip
        m_strToolTipText = strToolTipText
        m_ctlControl = ctlToolTipControl
    End Sub
End Class
End Namespace
