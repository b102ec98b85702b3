Namespace CommonLib
''' <summary>
''' TemperatureChart's top strip: one TopChatElement for each trend chart item, left to right,
''' each showing the item's name, sign, colour and scale.
''' </summary>
Public Class TopChart
    Inherits UserControl

    Private m_lstItemName As New List(Of String)

    ''' <summary>
    ''' The item types shown, in order.
    ''' </summary>
    Public ReadOnly Property ItemNameList As List(Of String)
        Get
            Return m_lstItemName
        End Get
    End Property

    ''' <summary>
    ''' Replaces the elements with one for each item of the list.
    ''' </summary>
    Public Sub SetTrendChartItem(ByVal value As GlobalType.TrendChartItemList)
        Me.SuspendLayout()
        For Each ctl As Control In Me.Controls.Cast(Of Control)().ToList()
            ctl.Dispose()
        Next
        m_lstItemName.Clear()
        Dim nLeft As Integer = 0
        For Each item As GlobalType.TrendChartItem In value
            Dim element As New TopChatElement
            element.strTypeName = item.ItemType
            element.ShowColor = item.Color
            element.UpLimit = item.UpLimit
            element.LowLimit = item.LowLimit
            element.Location = New Point(nLeft, 0)
            element.Height = Me.Height
            nLeft += element.Width
            Me.Controls.Add(element)
            m_lstItemName.Add(item.ItemType)
        Next
        Me.ResumeLayout()
    End Sub
End Class
End Namespace
