' Defines a six-column table of cancelled medical record submissions and a PrintTable subclass
' that prints one such table. Callers fill or replace dtDataSource before printing. When print
' data is initialised, the subclass turns off bDoTrim and makes that table the only table in the
' inherited dsDataSource.
Option Explicit On
Option Strict On
Namespace CommonLib
''' <summary>
''' 取消提交病历数据表
''' </summary>
''' <remarks></remarks>
Public Class CancelSubmitMrRecDataTable
    Inherits DataTable
    ''' <summary>
    ''' 列定义
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' The columns hold the inpatient number, patient ID and name, submitting department and
        ' doctor, and operator. Each is added by name only, so each holds strings.
        Me.Columns.Add("strInpNo")
        Me.Columns.Add("strPatientID")
        Me.Columns.Add("strPatientName")
        Me.Columns.Add("strSubmitDept")
        Me.Columns.Add("strSubmitDoctor")
        Me.Columns.Add("strOperater")
    End Sub
End Class
''' <summary>
''' 打印取消提交病历
''' </summary>
''' <remarks></remarks>
Public Class PrintCancelSubmitMrRec
    Inherits PrintTable

    '数据表
    Private m_dtDataSource As New CancelSubmitMrRecDataTable

    ''' <summary>
    ''' 数据表
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property dtDataSource() As CancelSubmitMrRecDataTable
        Get
            Return Me.m_dtDataSource
        End Get
        Set(ByVal value As CancelSubmitMrRecDataTable)
            Me.m_dtDataSource = value
        End Set
    End Property

    ''' <summary>
    ''' 初始化打印数据
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub InitPrintData()
        Me.bDoTrim = False
        Me.dsDataSource.Tables.Clear()
        ' The table object is added directly rather than copied. A table that already belongs to
        ' another DataSet makes Add throw. Clearing first lets repeated calls re-add the same
        ' table.
        Me.dsDataSource.Tables.Add(Me.m_dtDataSource)
    End Sub
End Class
End Namespace
