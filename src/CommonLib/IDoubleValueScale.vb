' Friend interface exposing a Double maximum, minimum and keystroke option.
Namespace CommonLib
Interface IDoubleValueScale
    Property MaximumNum() As Double
    Property MinimumNum() As Double
    Property KeyStrokes() As VicoLib.ExtendedTextbox.KeystrokeOption
End Interface
End Namespace
