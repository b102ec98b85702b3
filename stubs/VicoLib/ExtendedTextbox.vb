' Stand-in for VicoLib, an outside UI library that can't be had: the extended text box and combo
' box that CommonLib's inputs build on, with only the members CommonLib uses.
Imports System.Text

Namespace VicoLib
    ''' <summary>A text box that filters typed keys and limits its text by byte length.</summary>
    Public Class ExtendedTextbox
        Inherits TextBox

        Public Enum KeystrokeOption
            All
            AllKeystrokes
            KeystrokeAlphabet
            DecimalOnly
            CustomMaxLength
        End Enum

        Public Enum TextLanguageOption
            All
            AsciiInput
        End Enum

        Public Property KeyStrokes As KeystrokeOption = KeystrokeOption.All
        Public Property TextLanguage As TextLanguageOption = TextLanguageOption.All
        ''' <summary>Longest text in bytes of the system's default encoding; 0 for no limit.</summary>
        Public Property MaxByteLength As Integer
        Public Property DecimalPoint As Boolean
        Public Property MinusSign As Boolean
        Public Property MaximumNum As Double
        Public Property MinimumNum As Double

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If Not e.Handled AndAlso Not KeyFilter.Accepts(e.KeyChar, Text, SelectionStart, SelectionLength, KeyStrokes, TextLanguage = TextLanguageOption.AsciiInput,
                                                          MaxByteLength, DecimalPoint, MinusSign, MinimumNum, MaximumNum) Then
                e.Handled = True
            End If
            MyBase.OnKeyPress(e)
        End Sub
    End Class

    ''' <summary>A combo box with the same key filter and byte limit as ExtendedTextbox.</summary>
    Public Class ExtendedComboBox
        Inherits ComboBox

        Public Enum TextLanguageOption
            All
            AsciiInput
        End Enum

        Public Property KeyStrokes As ExtendedTextbox.KeystrokeOption = ExtendedTextbox.KeystrokeOption.All
        Public Property TextLanguage As TextLanguageOption = TextLanguageOption.All
        Public Property MaxByteLength As Integer
        Public Property DecimalPoint As Boolean
        Public Property MinusSign As Boolean
        Public Property MaximumNum As Double
        Public Property MinimumNum As Double
        ''' <summary>Set while the box serves as a grid's editing control.</summary>
        Public Property IsInDataGridView As Boolean

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If DropDownStyle <> ComboBoxStyle.DropDownList AndAlso Not e.Handled AndAlso
               Not KeyFilter.Accepts(e.KeyChar, Text, SelectionStart, SelectionLength, KeyStrokes, TextLanguage = TextLanguageOption.AsciiInput,
                                     MaxByteLength, DecimalPoint, MinusSign, MinimumNum, MaximumNum) Then
                e.Handled = True
            End If
            MyBase.OnKeyPress(e)
        End Sub
    End Class

    ''' <summary>Subclasses a window of an ExtendedComboBox; its messages go on unchanged.</summary>
    Public Class SubclassHWND
        Inherits NativeWindow

        Private ReadOnly m_ctlOwner As ExtendedComboBox

        Public Sub New(ByVal ctl As ExtendedComboBox)
            m_ctlOwner = ctl
        End Sub
    End Class

    ''' <summary>The key rule shared by the text box and the combo box.</summary>
    Friend Module KeyFilter
        Friend Function Accepts(ByVal ch As Char, ByVal strText As String, ByVal nSelStart As Integer, ByVal nSelLength As Integer,
                                ByVal eKeys As ExtendedTextbox.KeystrokeOption, ByVal bAsciiOnly As Boolean, ByVal nMaxLength As Integer,
                                ByVal bDecimalPoint As Boolean, ByVal bMinusSign As Boolean, ByVal dMin As Double, ByVal dMax As Double) As Boolean
            ' Control keys such as backspace always pass.
            If Char.IsControl(ch) Then Return True
            If bAsciiOnly AndAlso AscW(ch) > 127 Then Return False
            strText = If(strText, String.Empty)
            nSelStart = Math.Max(0, Math.Min(nSelStart, strText.Length))
            nSelLength = Math.Max(0, Math.Min(nSelLength, strText.Length - nSelStart))
            Dim strNew As String = strText.Remove(nSelStart, nSelLength).Insert(nSelStart, ch)
            Select Case eKeys
                Case ExtendedTextbox.KeystrokeOption.KeystrokeAlphabet
                    If Not ((ch >= "a"c AndAlso ch <= "z"c) OrElse (ch >= "A"c AndAlso ch <= "Z"c)) Then Return False
                Case ExtendedTextbox.KeystrokeOption.DecimalOnly
                    If ch = "."c Then
                        If Not bDecimalPoint OrElse strText.Remove(nSelStart, nSelLength).Contains(".") Then Return False
                    ElseIf ch = "-"c Then
                        If Not bMinusSign OrElse nSelStart <> 0 OrElse strText.Remove(nSelStart, nSelLength).Contains("-") Then Return False
                    ElseIf Not Char.IsDigit(ch) Then
                        Return False
                    End If
                    Dim dValue As Double
                    If dMax > dMin AndAlso Double.TryParse(strNew, dValue) AndAlso (dValue > dMax OrElse (dValue < 0 AndAlso dValue < dMin)) Then Return False
            End Select
            If nMaxLength > 0 Then
                ' CustomMaxLength counts characters; every other option counts bytes.
                Dim nLength As Integer = If(eKeys = ExtendedTextbox.KeystrokeOption.CustomMaxLength, strNew.Length, Encoding.Default.GetByteCount(strNew))
                If nLength > nMaxLength Then Return False
            End If
            Return True
        End Function
    End Module
End Namespace
