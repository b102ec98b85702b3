' Holds one patient's record as six separate strings. Each string is read and written through a
' matching property that does no checks or conversion, so any value, including Nothing, is stored
' exactly as given.
Namespace CommonLib
''' <summary>
''' Apart from its fields the class holds no state. No property reads or changes another, so the
''' values can be set in any order.
''' </summary>
Public Class PatientCondition

    '患者编号: 
    Private m_strPatientId As String
    '床号: 
    Private m_strBedLabel As String
    '患者姓名: 
    Private m_strPatientName As String
    '病情: 
    Private m_strPatientCondition As String
    '初步诊断: 
    Private m_strDiagnosis As String
    '改变讨论: 
    Private m_strResult As String

    '患者编号: 
    Public Property strPatientId() As String
        Set(ByVal value As String)
            m_strPatientId = value
        End Set
        Get
            Return m_strPatientId
        End Get
    End Property
    '床号: 
    Public Property strBedLabel() As String
        Set(ByVal value As String)
            m_strBedLabel = value
        End Set
        Get
            Return m_strBedLabel
        End Get
    End Property
    '患者姓名: 
    Public Property strPatientName() As String
        Set(ByVal value As String)
            m_strPatientName = value
        End Set
        Get
            Return m_strPatientName
        End Get
    End Property
    '病情: 
    Public Property strPatientCondition() As String
        Set(ByVal value As String)
            m_strPatientCondition = value
        End Set
        Get
            Return m_strPatientCondition
        End Get
    End Property
    '初步诊断: 
    Public Property strDiagnosis() As String
        Set(ByVal value As String)
            m_strDiagnosis = value
        End Set
        Get
            Return m_strDiagnosis
        End Get
    End Property
    '改变讨论: 
    Public Property strResult() As String
        Set(ByVal value As String)
            m_strResult = value
        End Set
        Get
            Return m_strResult
        End Get
    End Property
    ''' <summary>
    ''' The empty constructor leaves every field Nothing until its property is assigned. Nothing
    ''' here supplies defaults, so callers must set each value they later read.
    ''' </summary>
    Sub New()

    End Sub

End Class
End Namespace
