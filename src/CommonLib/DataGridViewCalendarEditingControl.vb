Imports VicoLib
Imports System.ComponentModel

Namespace CommonLib
	''' <summary>
	''' Editing control shown by DataGridViewCalendarCell. Date.MinValue in Value stands for an
	''' empty cell.
	''' </summary>
	Class DataGridViewCalendarEditingControl
		Inherits VicoLib.ExtentCalendar
		Implements IDataGridViewEditingControl
#Region "class declaration"
		Private dataGridViewControl As DataGridView
		Private valueIsChanged As Boolean = False
		Private rowIndexNum As Integer
#End Region 'class declaration

		''' <summary>
		''' The full Date range is the default, so the cell's MinDate/MaxDate check lets every date
		''' through unless a caller narrows it.
		''' </summary>
		Public Sub New()

			Me.Format = VicoLib.ExtentCalendar.FormatOption.DateAndTime
			Me.MinDate = Date.MinValue
			Me.MaxDate = Date.MaxValue
		End Sub 'New

#Region "IDataGridViewEditingControl Implement"
		'/ <summary>
		'/ Implements the IDataGridViewEditingControl.EditingControlFormattedValue
		'/ property.
		'/ </summary>
		Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
			Get
				Return Me.Value
			End Get
			Set(ByVal value As Object)
				' Nothing, empty text, or any text Date.Parse rejects clears the editor to
				' Date.MinValue instead of raising an error.
				Try
					Me.Value = Date.Parse(CStr(value))
				Catch ex As Exception
					Me.Value = Date.MinValue
				End Try
			End Set
		End Property 'EditingControlFormattedValue

		'/ <summary>
		'/ Implements the
		'/ IDataGridViewEditingControl.GetEditingControlFormattedValue method.
		'/ </summary>
		Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
			' An empty editor hands back an empty string, not the text of Date.MinValue. Otherwise
			' the text follows the current culture, and the cell parses it again when formatting.
			If Me.Value = Date.MinValue Then
				Return String.Empty
			End If
			Return Me.Value.ToString()
		End Function 'GetEditingControlFormattedValue

		'/ <summary>
		'/ Implements the
		'/ IDataGridViewEditingControl.ApplyCellStyleToEditingControl method.
		'/ </summary>
		Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
			' Only the inner DateTimePicker takes the grid's font and colours.
			Me.DateTimePicker.Font = dataGridViewCellStyle.Font
			Me.DateTimePicker.CalendarForeColor = dataGridViewCellStyle.ForeColor
			Me.DateTimePicker.CalendarMonthBackground = dataGridViewCellStyle.BackColor
		End Sub 'ApplyCellStyleToEditingControl

		'/ <summary>
		'/ Implements the IDataGridViewEditingControl.EditingControlRowIndex
		'/ property.
		'/ </summary>
		Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
			Get
				Return rowIndexNum
			End Get
			Set(ByVal value As Integer)
				rowIndexNum = value
			End Set
		End Property 'EditingControlRowIndex

		'/ <summary>
		'/ Implements the
		'/ IDataGridViewEditingControl.EditingControlWantsInputKey method.
		'/ </summary>
		Public Function EditingControlWantsInputKey(ByVal key As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
			' Let the DateTimePicker handle the keys listed.
			Select Case key And Keys.KeyCode
				' Only paging, Home/End and the arrow keys stay with the editor; Tab, Enter and
				' the rest go to the grid. Modifier bits are masked off first, so Shift+Up counts
				' as Up.
				Case Keys.Prior, Keys.[Next], Keys.[End], Keys.Home, Keys.Left, Keys.Up, Keys.Right, Keys.Down
					Return True
				Case Else
					Return False
			End Select
		End Function 'EditingControlWantsInputKey

		'/ <summary>
		'/ Implements the IDataGridViewEditingControl.PrepareEditingControlForEdit
		'/ method.
		'/ </summary>
		Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
			If selectAll Then
				' Select all the text when you open the DatePicker
				Me.SelectAll()
			End If
		End Sub 'PrepareEditingControlForEdit

		'/ <summary>
		'/ Implements the IDataGridViewEditingControl
		'/ .RepositionEditingControlOnValueChange property.
		'/ </summary>
		Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
			Get
				Return False
			End Get
		End Property 'RepositionEditingControlOnValueChange

		'/ <summary>
		'/ Implements the IDataGridViewEditingControl
		'/ .EditingControlDataGridView property.
		'/ </summary>
		Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
			Get
				Return dataGridViewControl
			End Get
			Set(ByVal value As DataGridView)
				dataGridViewControl = value
			End Set
		End Property 'EditingControlDataGridView

		'/ <summary>
		'/ Implements the IDataGridViewEditingControl
		'/ .EditingControlValueChanged property.
		'/ </summary>
		Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
			Get
				Return valueIsChanged
			End Get
			Set(ByVal value As Boolean)
				valueIsChanged = value
			End Set
		End Property 'EditingControlValueChanged

		'/ <summary>
		'/ Implements the IDataGridViewEditingControl
		'/ .EditingPanelCursor property.
		'/ </summary>
		Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
			Get
				Return MyBase.Cursor
			End Get
		End Property 'EditingPanelCursor
#End Region 'IDataGridViewEditingControl Implement

#Region "Handle Value Changed"
		''' <summary>
		''' Flags the edit and marks the current cell dirty so the grid will commit it. The call
		''' fails while EditingControlDataGridView is still Nothing, and that error is ignored.
		''' </summary>
		Private Sub HandleValueChanged(ByVal sender As Object, ByVal eventargs As EventArgs) Handles MyBase.ValueChanged
			' Notify the DataGridView that the contents of the cell have changed.
			valueIsChanged = True
			Try
				EditingControlDataGridView.NotifyCurrentCellDirty(True)
			Catch ex As Exception

			End Try
		End Sub 'HandleValueChanged
#End Region 'Handle Value Changed

		Friend Sub UpdateValue()
			MyBase.GetValue()
		End Sub 'UpdateValue

        ''' <summary>
        ''' The setting lives on the inner MskTxtDate; this control keeps no copy of it.
        ''' </summary>
        <Description("Extension Property: Sets whether or not right click menu is enable")> _
        Public Property RightMenuEnable() As Boolean
            Get
                Return Me.MskTxtDate.RightMenuEnable
            End Get
            Set(ByVal value As Boolean)
                Me.MskTxtDate.RightMenuEnable = value
            End Set
        End Property
	End Class 'DataGridViewCalendarEditingControl
End Namespace
