Namespace CommonLib
''' <summary>
''' Carries the index list of the clicked time segment, by which the caller finds the orders the
''' segment stands for.
''' </summary>
Public Class TimeSegmentClickEventArgs
    Inherits EventArgs

    Private m_colIndexList As Microsoft.VisualBasic.Collection

    Public ReadOnly Property IndexList() As Microsoft.VisualBasic.Collection
        Get
            Return m_colIndexList
        End Get
    End Property

    Public Sub New(ByVal IndexList As Microsoft.VisualBasic.Collection)
        m_colIndexList = IndexList
    End Sub
End Class
End Namespace
