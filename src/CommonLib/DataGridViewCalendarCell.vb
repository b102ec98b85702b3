' Displays and edits date values that a grid stores as text. DataGridViewCalendarColumn gives each
' new row a DataGridViewCalendarCell and holds two settings: the date format and the placeholder
' text shown when there is no date. The cell turns stored text into "yyyy-MM-dd HH:mm" or
' "yyyy-MM-dd" for display, according to the column's DateFormat. When editing starts, it loads
' the value into a DataGridViewCalendarEditingControl, and it keeps that control in step when the
' cell's value is set later. Inside the editing control, Date.MinValue stands for "no date".
Imports System.ComponentModel


Namespace CommonLib
	Public Class DataGridViewCalendarCell
		Inherits DataGridViewCustomEditCell
#Region "Constructor"
		Public Sub New()
			MyBase.New()
		End Sub
#End Region
#Region "Override"

		''' <summary>
		''' Falls back to the current time (or today at midnight for a date-only control) whenever
		''' the cell text does not convert with CDate, for example when it is the placeholder. A
		''' date below ctl.MinDate, or one above ctl.MaxDate, leaves the control's value unchanged.
		''' </summary>
		Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
			MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
			Dim ctl As DataGridViewCalendarEditingControl = TryCast(DataGridView.EditingControl, DataGridViewCalendarEditingControl)
			Dim dtImport As Date
			Try
				If ctl.Format = VicoLib.ExtentCalendar.FormatOption.DateAndTime Then
					dtImport = CDate(Value)
				Else
					dtImport = CDate(Me.Value)
				End If
			Catch ex As Exception
				If ctl.Format = VicoLib.ExtentCalendar.FormatOption.DateAndTime Then
					ctl.DateTimePicker.Value = Date.Now
				Else
					ctl.DateTimePicker.Value = Date.Now.Date
				End If
				' Date.MinValue marks an empty date. GetEditingControlFormattedValue turns it into
				' an empty string.
				ctl.Value = Date.MinValue
				Exit Sub
			End Try
			If dtImport <> Date.MinValue Then
				If dtImport >= ctl.MinDate Then
					If dtImport > ctl.MaxDate Then
						Exit Sub
					Else
						If ctl.Format = VicoLib.ExtentCalendar.FormatOption.DateAndTime Then
							ctl.Value = CDate(Me.Value)
						Else
							ctl.Value = CDate(Me.Value)
						End If
					End If
				End If
			Else
				If ctl.Format = VicoLib.ExtentCalendar.FormatOption.DateAndTime Then
					ctl.DateTimePicker.Value = Date.Now
				Else
					ctl.DateTimePicker.Value = Date.Now.Date
				End If
				ctl.Value = Date.MinValue
			End If
		End Sub 'InitializeEditingControl

		''' <summary>
		''' Parses the stored text and re-renders it without seconds, with the month, day and hour
		''' zero-padded. Nothing, DBNull, the two zero strings and any unparsable text all show the
		''' placeholder instead.
		''' </summary>
		Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, ByVal valueTypeConverter As TypeConverter, ByVal formattedValueTypeConverter As TypeConverter, ByVal context As DataGridViewDataErrorContexts) As Object
			Dim strNullDisplayValue As String = "0000-00-00 00:00"
			Dim extendedCalendarColumn As DataGridViewCalendarColumn = TryCast(Me.OwningColumn, DataGridViewCalendarColumn)
			' The column's placeholder is used only when it is set and differs from the built-in
			' default.
			If (extendedCalendarColumn IsNot Nothing) AndAlso (extendedCalendarColumn.NullDisplayValue IsNot Nothing) AndAlso extendedCalendarColumn.NullDisplayValue <> strNullDisplayValue Then
				strNullDisplayValue = extendedCalendarColumn.NullDisplayValue
			End If
			If value Is Nothing Then
				value = strNullDisplayValue
				Return MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context)
			End If

			' These are exact comparisons against ToString, so a value that renders differently,
			' even if it means the same instant, falls through to parsing.
			If value Is DBNull.Value _
				OrElse value.ToString() = "0:00:00" _
				OrElse value.ToString() = "0001-1-1 0:00:00" Then
				value = strNullDisplayValue
				Return MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context)
			End If

			Try
				Dim dt As Date = Date.Parse(value.ToString)
				' When the owning column is not a DataGridViewCalendarColumn, this member access
				' throws and the catch block shows the placeholder.
				If extendedCalendarColumn.DateFormat = DataGridViewCalendarColumn.FormatOption.DateAndTime Then
					value = dt.ToString("yyyy-MM-dd HH:mm")
				Else
					value = dt.ToString("yyyy-MM-dd")
				End If
			Catch ex As Exception
				value = strNullDisplayValue
			End Try

			Return MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context)
		End Function 'GetFormattedValue

		Public Overrides ReadOnly Property EditType() As Type
			Get
				Return GetType(DataGridViewCalendarEditingControl)
			End Get
		End Property 'EditType

		Public Overrides ReadOnly Property ValueType() As Type
			Get
				' Cell values are kept as strings, so every display and edit parses them again.
				Return GetType(String)
			End Get
		End Property 'ValueType

		Public Overrides ReadOnly Property DefaultNewRowValue() As Object
			Get
				' Matches the column's default placeholder. It does not parse, so a new row
				' displays as empty.
				Return "0000-00-00 00:00"
			End Get
		End Property 'DefaultNewRowValue

		''' <summary>
		''' Stores the value first. Then, if a calendar editing control is editing this same row, it
		''' copies the new value into that control when the two differ. Nothing or DBNull clears the
		''' control to Date.MinValue. Conversion failures, such as placeholder text, are swallowed,
		''' and the control keeps its previous date.
		''' </summary>
		Protected Overrides Function SetValue(ByVal rowIndex As Integer, ByVal value As Object) As Boolean
			Dim csq As DataGridViewCalendarColumn
			csq = TryCast(Me.OwningColumn, DataGridViewCalendarColumn)

			Dim presult As Boolean = MyBase.SetValue(rowIndex, value)

			If (Me.DataGridView Is Nothing) OrElse (Me.DataGridView.EditingControl Is Nothing) Then
				Return presult
			End If
			If Not TypeOf Me.DataGridView.EditingControl Is DataGridViewCalendarEditingControl Then
				Return presult
			End If

			Dim ctl As DataGridViewCalendarEditingControl = DirectCast(Me.DataGridView.EditingControl, DataGridViewCalendarEditingControl)

			If ctl.EditingControlRowIndex = rowIndex Then
				Try
					If ctl.Value <> Me.Value Then
						If value Is Nothing OrElse value Is DBNull.Value Then
							ctl.Value = Date.MinValue
						Else
							If csq.DateFormat = DataGridViewCalendarColumn.FormatOption.DateAndTime Then
								ctl.Value = CDate(Me.Value)
							Else
								ctl.Value = CDate(Me.Value)
							End If
						End If
					End If
				Catch ex As Exception

				End Try
			End If

			Return presult
		End Function 'SetValue
#End Region 'Override
	End Class 'DataGridViewCalendarCell

'////////////////////////////////////////////////////////////////
'//
'// DataGridViewCalendarColumn
'//
'////////////////////////////////////////////////////////////////
	Public Class DataGridViewCalendarColumn
       Inherits DataGridViewColumn

		''' <summary>
		''' Default placeholder. Setting DateFormat overwrites it.
		''' </summary>
		Private m_nullDisplayValue As String = "0000-00-00 00:00"
        Public Property NullDisplayValue() As String
            Get
                Return m_nullDisplayValue
            End Get
            Set(ByVal Value As String)
                m_nullDisplayValue = Value
            End Set
        End Property

		Public Enum FormatOption
			DateOnly
			DateAndTime
		End Enum
		Private m_eFormatOption As FormatOption = FormatOption.DateAndTime
        Public Property DateFormat() As FormatOption
            Get
                Return m_eFormatOption
            End Get
            Set(ByVal Value As FormatOption)
                m_eFormatOption = Value
                ' Changing the format replaces any non-empty placeholder, including a custom one,
                ' with the default for that format. To keep a custom placeholder, set
                ' NullDisplayValue after DateFormat.
                If (Not (String.IsNullOrEmpty(m_nullDisplayValue))) Then
                    If (Value = FormatOption.DateOnly) Then
                        m_nullDisplayValue = "0000-00-00"
                    Else
                        m_nullDisplayValue = "0000-00-00 00:00"
                    End If
                End If
            End Set
        End Property

        Private m_bRightMenuEnable As Boolean = False
        <Description("Extension Property: Sets whether or not right click menu is enable")> _
        Public Property RightMenuEnable() As Boolean
            Get
                Return m_bRightMenuEnable
            End Get
            Set(ByVal value As Boolean)
                m_bRightMenuEnable = value
            End Set
        End Property

		''' <summary>
		''' NullDisplayValue is copied after DateFormat. By the rule above, the copy therefore
		''' keeps the source's placeholder.
		''' </summary>
		Public Overrides Function Clone() As Object
			' The base Clone creates the new column but does not know about these added
			' properties, so each one is copied by hand.
			Dim dataGridViewColumn As DataGridViewCalendarColumn = DirectCast(MyBase.Clone(), DataGridViewCalendarColumn)
			dataGridViewColumn.DateFormat = Me.DateFormat
			dataGridViewColumn.NullDisplayValue = Me.NullDisplayValue
            dataGridViewColumn.RightMenuEnable = Me.RightMenuEnable
			Return dataGridViewColumn
		End Function 'Clone

#Region "Constructor"
		Public Sub New()
			' The cell passed in here becomes CellTemplate, and the grid clones it for every row
			' of this column.
			MyBase.New(New DataGridViewCalendarCell())
		End Sub 'New
#End Region 'Constructor

#Region "Override Properties"
		Public Overrides Property CellTemplate() As DataGridViewCell
			Get
				Return MyBase.CellTemplate
			End Get
			Set(ByVal value As DataGridViewCell)
				' Nothing is accepted. Any other template must be a DataGridViewCalendarCell
				' or derive from it, or InvalidCastException is thrown.
				If Value IsNot Nothing AndAlso Not GetType(DataGridViewCalendarCell).IsAssignableFrom(Value.GetType()) Then
					Throw New InvalidCastException("Must be a DataGridViewCalendarCell")
				End If

				MyBase.CellTemplate = Value
			End Set
		End Property 'CellTemplate
#End Region 'Override Properties

	End Class 'DataGridViewCalendarColumn
End Namespace
