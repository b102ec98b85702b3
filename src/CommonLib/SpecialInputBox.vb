Namespace CommonLib
''' <summary>
''' ExtendedInputBox's input: a rich text box, so that superscript and subscript can be set on
''' single characters, into which CharListBox puts its special characters.
''' </summary>
Public Class SpecialInputBox
    Inherits RichTextBox
End Class
End Namespace
