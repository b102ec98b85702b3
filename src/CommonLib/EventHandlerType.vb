' Declares the delegate types that the library's controls use as event signatures. Each takes the
' raising object as sender plus one argument: an EventArgs value, a custom arguments object, or a
' selected dictionary item. BeforeDropDownHandler instead takes a ByRef Boolean, which a handler
' can set so that the raiser reads the changed value after the call returns.
Namespace CommonLib
Public Delegate Sub ValueChangedHandler(ByVal sender As Object, ByVal e As ValueChangedEventArgs)

''' <summary>
''' 医生项目操作下拉框
''' </summary>
''' <param name="sender"></param>
''' <param name="bCancel"></param>
''' <remarks></remarks>
Public Delegate Sub BeforeDropDownHandler(ByVal sender As Object, ByRef bCancel As Boolean)

''' <summary>
''' 医生项目选择后发生
''' </summary>
''' <param name="sender"></param>
''' <param name="dictInfo"></param>
''' <remarks></remarks>
Public Delegate Sub DictItemSelectedHandler(ByVal sender As Object, ByVal dictInfo As EMRS.DataModel.IHDItemInfo)

Public Delegate Sub DictionaryReadOnlyChangedHandler(ByVal sender As Object, ByVal e As EventArgs)

Public Delegate Sub VicoDataGridViewComboBoxSelectedIndexChangedHandler(ByVal sender As Object, ByVal e As VicoDataGridViewComboBoxSelectedIndexChangedEventArgs)

''' <summary>
''' Takes only the sender, so handlers get no detail about why the load failed.
''' </summary>
Public Delegate Sub LoadDictFailedHandler(ByVal sender As Object)

Public Delegate Sub BeforeDictionaryShowingHandler(ByVal sender As Object, ByVal e As BeforeDictionaryShowingEventArgs)
Public Delegate Sub BeforeEditingControlShowingHandler(ByVal sender As Object, ByVal e As BeforeEditingControlShowingEventArgs)
Public Delegate Sub DictionaryTextChangedHandler(ByVal sender As Object, ByVal e As EventArgs)

Public Delegate Sub PointMouseEnterEventHandler(ByVal sender As Object, ByVal e As PointMouseEnterEventArgs)
Public Delegate Sub TimeSegmentMouseEnterEventHandler(ByVal sender As Object, ByVal e As TimeSegmentMouseEnterEventArgs)
Public Delegate Sub TimeSegmentClickEventHandler(ByVal sender As Object, ByVal e As TimeSegmentClickEventArgs)

''' <summary>
''' BtnClick, TemperatureChatSizeChange and NameLableClick share the plain EventArgs shape, so one
''' method with that signature can be attached through any of them.
''' </summary>
Public Delegate Sub BtnClick(ByVal sender As Object, ByVal e As EventArgs)
Public Delegate Sub ShortcutKeyPressedHandler(ByVal sender As Object, ByVal e As ShortcutKeyPressedEventArgs)
Public Delegate Sub TemperatureChatSizeChange(ByVal sender As Object, ByVal e As EventArgs)
Public Delegate Sub NavActItemClickEventHandler(ByVal sender As Object, ByVal e As NavActItemClickEventArgs)
Public Delegate Sub NavActItemMouseEnterEventHandler(ByVal sender As Object, ByVal e As NavActItemMouseEnterEventArgs)
Public Delegate Sub NameLableClick(ByVal sender As Object, ByVal e As System.EventArgs)
End Namespace
