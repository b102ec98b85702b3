' Carries an editing control, a row index and a Cancel flag to event handlers; the constructor
' sets all three, and each stays writable afterwards so a handler can change them on the same
' instance.
Namespace CommonLib
Public Class BeforeDictionaryShowingEventArgs

    Private m_clsComboDictionary As DataGridViewShortCutTextBoxEditingControl = Nothing
    Public Property ComboDictionary() As DataGridViewShortCutTextBoxEditingControl
        Get
            Return m_clsComboDictionary
        End Get
        Set(ByVal Value As DataGridViewShortCutTextBoxEditingControl)
            m_clsComboDictionary = Value
        End Set
    End Property

    Private m_nRowIndex As Integer = -1
    Public Property RowIndex() As Integer
        Get
            Return m_nRowIndex
        End Get
        Set(ByVal Value As Integer)
            m_nRowIndex = Value
        End Set
    End Property

    Private m_bCancel As Boolean = False
    Public Property Cancel() As Boolean
        Get
            Return m_bCancel
        End Get
        Set(ByVal Value As Boolean)
            m_bCancel = Value
        End Set
    End Property

    ''' <summary>
    ''' Every field is assigned here, so the Nothing, -1 and False initializers above are always
    ''' replaced by the caller's arguments.
    ''' </summary>
    Public Sub New(ByVal clsComboDictionary As DataGridViewShortCutTextBoxEditingControl, ByVal nRowIndex As Integer, ByVal bCancel As Boolean)
        m_clsComboDictionary = clsComboDictionary
        m_nRowIndex = nRowIndex
        m_bCancel = bCancel
    End Sub
End Class
End Namespace
