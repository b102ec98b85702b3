' Plain value types that bundle related settings; each constructor copies its arguments straight
' into the fields.
Imports JarlControls
Imports DataAcc
Namespace CommonLib
Public Structure FIELDSNAMECODE
    Dim NAME As String
    Dim CODE As String
    Dim WIDTH As Single
    Dim ALIGN As Short
    Dim AllowAutoSort As Boolean
    ''' <summary>
    ''' Only the name and code are required; by default the alignment is 0, the width is 70 and
    ''' automatic sorting is allowed.
    ''' </summary>
    Public Sub New(ByVal pNAME As String, ByVal pCODE As String, Optional ByVal pALIGN As Short = 0, _
                   Optional ByVal pWIDTH As Single = 70, Optional ByVal pSort As Boolean = True)
        NAME = pNAME
        CODE = pCODE
        WIDTH = pWIDTH
        ALIGN = pALIGN
        AllowAutoSort = pSort
    End Sub
End Structure
Public Structure VALIDATECONTROLINFO
    Dim txtBox As System.Windows.Forms.TextBox
    Dim IsNotNull As Boolean
    Dim IsNubernic As Boolean
    Dim MaxBytes As Integer
    Dim IsUnicode As Boolean
    Dim IsDate As Boolean

    ''' <summary>
    ''' Only the text box is required; every flag defaults to False and MaxBytes defaults to 0.
    ''' </summary>
    Public Sub New(ByVal pTextBox As System.Windows.Forms.TextBox, Optional ByVal pIsNotNull As Boolean = False, Optional ByVal pIsNubernic As Boolean = False, Optional ByVal pMaxBytes As Integer = 0, Optional ByVal pIsUnicode As Boolean = False, Optional ByVal pIsDate As Boolean = False)
        txtBox = pTextBox
        MaxBytes = pMaxBytes
        IsNotNull = pIsNotNull
        IsNubernic = pIsNubernic
        IsUnicode = pIsUnicode
        IsDate = pIsDate

    End Sub
End Structure
Public Structure ListItem
    Dim Name As String
    Dim Value As String

    Public Sub New(ByVal strName As String, ByVal objValue As String)
        Name = strName
        Value = objValue
    End Sub
    ''' <summary>
    ''' Returning Name lets a list control display the name while Value stays available on the
    ''' selected item.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Structure

End Namespace
