' Provides a grid combo-box column whose cells store the combo's text as a string. While a cell is
' edited, DataGridViewDynamicComboxEditingControl supplies the text. DetachEditingControl writes
' that text back into the cell, and every later SetValue reports the new value through the owning
' DataGridViewDynamicComboBoxColumn's RaiseValueChanged. The editing control can lay a status
' label over a DropDownList combo through StatusText. A child control being present is how the
' cell recognises that overlay and skips writing its text back. Selecting an item removes the
' overlay. The remaining classes are plain argument holders filled by their constructors.
Imports System.Drawing.Drawing2D
Imports VicoLib

Namespace CommonLib
    ''' <summary>
    ''' An ExtendedComboBox that serves as the grid's editing control for
    ''' DataGridViewDynamicComboBoxCell. Its Text is both the formatted value and the value the cell
    ''' takes on detach.
    ''' </summary>
    Public Class DataGridViewDynamicComboxEditingControl
        Inherits ExtendedComboBox
        Implements IDataGridViewEditingControl

#Region "Fields"
        Private dataGridViewControl As DataGridView
        ''' <summary>
        ''' Within this class, this flag changes only through the EditingControlValueChanged
        ''' property.
        ''' </summary>
        Private valueIsChanged As Boolean = False
        Private rowIndexNum As Integer
#End Region

        ''' <summary>
        ''' A single label instance, reused each time. StatusText adds it as the combo's only child,
        ''' and every Controls.Clear call takes it away again.
        ''' </summary>
        Private lblStatus As Label = New Label()

#Region "Constructor"
        Public Sub New()
            MyBase.New()
            AddHandler Me.SelectedIndexChanged, AddressOf Me.SelectedIndexChangedHandler
            AddHandler Me.SizeChanged, AddressOf Me.SizeChangedHandler
        End Sub
#End Region


        Public Property EditingControlFormattedValue() As Object _
            Implements _
                System.Windows.Forms.IDataGridViewEditingControl.EditingControlFormattedValue
            Get
                Return Me.Text
            End Get
            Set(ByVal value As Object)
                ' Values that are not strings, including Nothing, are ignored, so Text keeps its
                ' previous content.
                Dim strValue1 As String = TryCast(value, String)
                If strValue1 IsNot Nothing Then
                    Me.Text = CStr(value)
                End If
            End Set
        End Property 'EditingControlFormattedValue

        Public Function GetEditingControlFormattedValue( _
            ByVal context As DataGridViewDataErrorContexts) As Object _
            Implements _
                System.Windows.Forms.IDataGridViewEditingControl.GetEditingControlFormattedValue
            Return Me.Text
        End Function 'GetEditingControlFormattedValue

        Public Sub ApplyCellStyleToEditingControl( _
            ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle) _
            Implements _
                System.Windows.Forms.IDataGridViewEditingControl.ApplyCellStyleToEditingControl
            ' Only the font is taken from the cell style; the colours and alignment are left as
            ' they are.
            Me.Font = dataGridViewCellStyle.Font
        End Sub 'ApplyCellStyleToEditingControl

        Public Property EditingControlRowIndex() As Integer Implements _
            System.Windows.Forms.IDataGridViewEditingControl.EditingControlRowIndex
            Get
                Return Me.rowIndexNum
            End Get
            Set(ByVal value As Integer)
                rowIndexNum = value
            End Set
        End Property 'EditingControlRowIndex

        Public Function EditingControlWantsInputKey( _
            ByVal key As System.Windows.Forms.Keys, _
            ByVal dataGridViewWantsInputKey As Boolean) As Boolean _
            Implements _
                System.Windows.Forms.IDataGridViewEditingControl.EditingControlWantsInputKey
            ' Claims every key. Keys the grid would otherwise handle, such as the arrows and Page
            ' Up/Down, therefore go to the combo box.
            Return True
        End Function 'EditingControlWantsInputKey

        Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements _
            System.Windows.Forms.IDataGridViewEditingControl.PrepareEditingControlForEdit
            ' Opens the list each time editing begins and ignores selectAll.
            Me.DroppedDown = True
        End Sub 'PrepareEditingControlForEdit

        Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements _
            System.Windows.Forms.IDataGridViewEditingControl.RepositionEditingControlOnValueChange
            Get
                Return False
            End Get
        End Property 'RepositionEditingControlOnValueChange

        Public Property EditingControlDataGridView() As DataGridView Implements _
            System.Windows.Forms.IDataGridViewEditingControl.EditingControlDataGridView
            Get
                Return Me.dataGridViewControl
            End Get
            Set(ByVal value As DataGridView)
                dataGridViewControl = value
            End Set
        End Property 'EditingControlDataGridView

        Public Property EditingControlValueChanged() As Boolean Implements _
            System.Windows.Forms.IDataGridViewEditingControl.EditingControlValueChanged
            Get
                Return valueIsChanged
            End Get
            Set(ByVal value As Boolean)
                valueIsChanged = value
            End Set
        End Property 'EditingControlValueChanged

        Public ReadOnly Property EditingPanelCursor() As Cursor Implements _
            System.Windows.Forms.IDataGridViewEditingControl.EditingPanelCursor
            Get
                Return MyBase.Cursor
            End Get
        End Property 'EditingPanelCursor

        Private Sub lblStatus_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
            Dim lbl1 As Control = TryCast(sender, Label)
            Dim pen As New Pen(Color.Black)
            pen.DashStyle = DashStyle.Dot
            ' The width and height are reduced by one because DrawRectangle includes its far edge.
            ' The dotted outline therefore stays inside the label.
            e.Graphics.DrawRectangle(pen, 0, 0, (lbl1.Width - 1), (lbl1.Height - 1))
            pen.Dispose()
        End Sub
        Private Sub lblStatus_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' The label covers the combo's text area, so a click on it resizes it and opens the
            ' list. This lets the user still pick an item.
            Me.lblStatus.Size = New Size(Me.Width - 23, Me.Height - 6)
            Me.lblStatus.Invalidate()
            Me.DroppedDown = True
        End Sub

        Private Sub SelectedIndexChangedHandler(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Only an actual selection removes the status overlay. An index of -1 keeps it.
            If Me.SelectedIndex >= 0 Then
                Me.Controls.Clear()
            End If
        End Sub

        Private Sub SizeChangedHandler(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Keeps the label sized to the combo. For example, a 120x24 combo gives a 97x18 label
            ' at (3,3), which spans x 3 to 99 and y 3 to 20.
            Me.lblStatus.Size = New Size(Me.Width - 23, Me.Height - 6)
            Me.lblStatus.Invalidate()
        End Sub

        Protected Overrides Sub OnInvalidated(ByVal e As System.Windows.Forms.InvalidateEventArgs)
            MyBase.OnInvalidated(e)
            ' Repaints the label whenever the combo is invalidated, so the overlay and its border
            ' are drawn again on top.
            Me.lblStatus.Invalidate()
        End Sub


        Friend Property StatusText() As String
            Get
                Return Me.lblStatus.Text
            End Get
            Set(ByVal value As String)
                ' An empty value removes the overlay but leaves lblStatus.Text as it was, so the
                ' getter still returns the old text.
                If String.IsNullOrEmpty(value) Then
                    Me.Controls.Clear()
                    Return
                End If

                If Me.DropDownStyle = ComboBoxStyle.DropDownList Then
                    ' Removing the handlers before adding them keeps repeated sets from attaching
                    ' duplicates. Removing a handler that was never added does nothing.
                    RemoveHandler Me.lblStatus.Paint, AddressOf Me.lblStatus_Paint
                    RemoveHandler Me.lblStatus.Click, AddressOf Me.lblStatus_Click
                    AddHandler Me.lblStatus.Paint, AddressOf Me.lblStatus_Paint
                    AddHandler Me.lblStatus.Click, AddressOf Me.lblStatus_Click
                    If Me.EditingControlDataGridView IsNot Nothing Then
                        Me.lblStatus.BackColor = Me.EditingControlDataGridView.DefaultCellStyle.SelectionBackColor
                    Else
                        ' This grid is created only to read the default selection back colour when
                        ' the control is not attached to a grid.
                        Dim tempDataGridView As New DataGridView()
                        Me.lblStatus.BackColor = tempDataGridView.DefaultCellStyle.SelectionBackColor
                    End If
                    Me.lblStatus.ForeColor = Me.ForeColor
                    Me.lblStatus.TextAlign = ContentAlignment.MiddleLeft
                    Me.lblStatus.Location = New Point(3, 3)

                    Me.lblStatus.Size = New Size(Me.Width - 23, Me.Height - 6)
                    Me.lblStatus.Text = value
                    Me.lblStatus.Font = Me.Font

                    ' Clearing first ensures the label is the only child. DetachEditingControl
                    ' relies on the child count to detect the overlay.
                    Me.Controls.Clear()
                    Me.Controls.Add(Me.lblStatus)
                    Me.lblStatus.BringToFront()
                Else
                    ' Other drop-down styles never show the overlay; they only remove any existing
                    ' one.
                    Me.Controls.Clear()
                End If
            End Set
        End Property

    End Class 'DataGridViewDynamicComboxEditingControl


    ''' <summary>
    ''' A cell whose value is a string taken from the dynamic combo editing control. It also carries
    ''' a list source and member names, along with two pairs of "current" objects that other code
    ''' sets.
    ''' </summary>
    Public Class DataGridViewDynamicComboBoxCell
        Inherits DataGridViewCustomEditCell

#Region "class declarations"
        ''' <summary>
        ''' None of these four fields is copied by Clone, so a cloned cell starts with all of them
        ''' as Nothing.
        ''' </summary>
        Private m_currentCellObjectValue As Object
        Private m_currentItem As Object
        Private m_listDataSource As IList = Nothing
        Private m_displayMember As String = Nothing
        Private m_valueMember As String = Nothing

        Private m_currentCellObjectValueFromCellSource As Object
        Private m_currentItemFromCellSource As Object
#End Region

#Region "Constructor"
        Public Sub New()
            MyBase.New()
        End Sub
#End Region

#Region "Public Properties"
        Friend ReadOnly Property OwningDynamicComboBoxColumn() As DataGridViewDynamicComboBoxColumn
            Get
                ' Returns Nothing when the cell belongs to some other column type. SetValue checks
                ' for this before raising the event.
                Return TryCast(Me.OwningColumn, DataGridViewDynamicComboBoxColumn)
            End Get
        End Property 'OwningDynamicComboBoxColumn

        '' current object cause event of cell drop down
        Public Property CurrentCellObjectValueFromCellSource() As Object
            Get
                Return m_currentCellObjectValueFromCellSource
            End Get
            Set(ByVal value As Object)
                m_currentCellObjectValueFromCellSource = value
            End Set
        End Property
        '' current Item cause event of cell drop down
        Public Property CurrentItemFromCellSource() As Object
            Get
                Return m_currentItemFromCellSource
            End Get
            Set(ByVal value As Object)
                m_currentItemFromCellSource = value
            End Set
        End Property
        '' current object cause event of combobox value change
        Public Property CurrentCellObjectValue() As Object
            Get
                Return m_currentCellObjectValue
            End Get
            Set(ByVal value As Object)
                m_currentCellObjectValue = value
            End Set
        End Property
        '' current Item cause event of combobox value change
        Public Property CurrentItem() As Object
            Get
                Return m_currentItem
            End Get
            Set(ByVal value As Object)
                m_currentItem = value
            End Set
        End Property
        Public Property DataSource() As IList
            Get
                Return m_listDataSource
            End Get
            Set(ByVal value As IList)
                m_listDataSource = value
            End Set
        End Property

        Public Property DisplayMember() As String
            Get
                Return m_displayMember
            End Get
            Set(ByVal value As String)
                m_displayMember = value
            End Set
        End Property
        Public Property ValueMember() As String
            Get
                Return m_valueMember
            End Get
            Set(ByVal value As String)
                m_valueMember = value
            End Set
        End Property
#End Region

#Region "Overridden Properties"
        Public Overrides Function Clone() As Object
            Dim dataGridViewCell As DataGridViewDynamicComboBoxCell = CType( _
                MyBase.Clone, DataGridViewDynamicComboBoxCell)
            ' The clone receives the same list reference, not a copy of the list.
            dataGridViewCell.DataSource = Me.DataSource
            dataGridViewCell.DisplayMember = Me.DisplayMember
            dataGridViewCell.ValueMember = Me.ValueMember
            Return dataGridViewCell
        End Function

        Public Overrides ReadOnly Property EditType() As Type
            Get
                Return GetType(DataGridViewDynamicComboxEditingControl)
            End Get
        End Property 'EditType

        Public Overrides ReadOnly Property ValueType() As Type
            Get
                Return GetType(String)
            End Get
        End Property 'ValueType

        Public Overrides ReadOnly Property DefaultNewRowValue() As Object
            Get
                ' New rows start with an empty string, which DetachEditingControl treats as "no
                ' text".
                Return String.Empty
            End Get
        End Property 'DefaultNewRowValue
#End Region

#Region "Override Methods"
        '/ <summary>
        '/ When the user has finished editing a cell, the DataGridView control
        '/ calls the DataGridViewCell.DetachEditingControl method of the cell
        '/ the user is editing. The text of the combo box is saved to the cell here.
        '/ </summary>
        Public Overrides Sub DetachEditingControl()
            ' Every path ends in the base detach. The early returns only decide whether the
            ' combo's text is written into the cell first.
            If Me.DataGridView Is Nothing Then
                MyBase.DetachEditingControl()
                Return
            End If
            Dim comboBoxEditingControl As DataGridViewDynamicComboxEditingControl =
                TryCast(Me.DataGridView.EditingControl, DataGridViewDynamicComboxEditingControl)
            If comboBoxEditingControl Is Nothing Then
                MyBase.DetachEditingControl()
                Return
            End If
            ' select something Will cause Index to change due to duplicated item 
            If comboBoxEditingControl.Controls.Count > 0 Then
                MyBase.DetachEditingControl()
                Return
            End If
            '' nothing specified by user
            If String.IsNullOrEmpty(comboBoxEditingControl.Text) Then
                '' there is no change
                If Me.Value Is Nothing OrElse Me.Value Is DBNull.Value Then
                    MyBase.DetachEditingControl()
                    Return
                End If
            End If
            '' there is change
            If Not comboBoxEditingControl.Text.Equals(Me.Value) Then
                ' An empty text still overwrites a cell that holds something. For example, a cell
                ' containing "A" with an empty combo becomes "". A cell that is Nothing or DBNull
                ' was already handled by the empty-text check above.
                If comboBoxEditingControl.Text <> String.Empty OrElse
                    (Me.Value IsNot DBNull.Value AndAlso Me.Value IsNot Nothing) Then
                    ' Assigning Value goes through SetValue, which raises the column's
                    ' RaiseValueChanged.
                    Me.Value = comboBoxEditingControl.Text
                    Try
                        '' this will cause value set
                        Me.DataGridView.NotifyCurrentCellDirty(True)
                    Catch ex As Exception

                    End Try

                End If
            End If
            MyBase.DetachEditingControl()
        End Sub
        Protected Overrides Function SetValue(ByVal rowIndex As Integer, ByVal value As Object) As Boolean
            ' The base stores the value first. The event is then raised only while a dynamic combo
            ' editing control is active and the owning column is a dynamic combo column. It is
            ' raised for a SetValue on any row, not only the row being edited.
            Dim presult As Boolean = MyBase.SetValue(rowIndex, value)
            If (Me.DataGridView Is Nothing) OrElse (Me.DataGridView.EditingControl Is Nothing) Then
                Return presult
            End If
            If Not TypeOf Me.DataGridView.EditingControl Is DataGridViewDynamicComboxEditingControl Then
                Return presult
            End If
            If Me.OwningDynamicComboBoxColumn Is Nothing Then
                Return presult
            End If

            '' caused combobox value change, which will caused CellValueChanged event
            Me.OwningDynamicComboBoxColumn.RaiseValueChanged(Me.DataGridView.EditingControl,
                                                             New ValueChangedEventArgs(Me,
                                                                                       DirectCast(Me.DataGridView.EditingControl,
                                                                                               DataGridViewDynamicComboxEditingControl),
                                                                                               value))

            Return presult
        End Function 'SetValue
#End Region 'Overridden Methods
    End Class 'DataGridViewDynamicComboBoxCell

    ''' <summary>
    ''' Traditional shortcut key held event (keyboard press and hold)
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ShortcutKeyPressedEventArgs
        Private m_clsEditingCell As DataGridViewDynamicComboBoxCell = Nothing

        Private m_eKeyData As Keys = Keys.None

        Private m_strDataGridViewName As String
        Private m_clsExtendedtextboxCell As DataGridViewExtendedTextBoxCell = Nothing

        Public Property EditingCell() As DataGridViewDynamicComboBoxCell
            Get
                Return m_clsEditingCell
            End Get
            Set(ByVal value As DataGridViewDynamicComboBoxCell)
                m_clsEditingCell = value
            End Set
        End Property

        Public Property ExtendedtextboxCell() As DataGridViewExtendedTextBoxCell
            Get
                Return Me.m_clsExtendedtextboxCell
            End Get
            Set(ByVal value As DataGridViewExtendedTextBoxCell)
                Me.m_clsExtendedtextboxCell = value
            End Set
        End Property

        Public Property KeyData() As Keys
            Get
                Return Me.m_eKeyData
            End Get

            Set(ByVal Value As Keys)
                Me.m_eKeyData = Value
            End Set
        End Property


        Public Property DataGridViewName() As String
            Get
                Return Me.m_strDataGridViewName
            End Get
            Set(ByVal value As String)
                Me.m_strDataGridViewName = value
            End Set
        End Property

        ''' <summary>
        ''' Each constructor fills only one of the two cell fields; the other stays Nothing. Readers
        ''' must check which one is set.
        ''' </summary>
        Public Sub New(ByVal strDataGridViewName As String, ByVal clsEditingCell As DataGridViewDynamicComboBoxCell,
                       ByVal keyData As Keys)
            Me.m_strDataGridViewName = strDataGridViewName

            Me.m_clsEditingCell = clsEditingCell

            Me.m_eKeyData = keyData
        End Sub

        Public Sub New(ByVal strDataGridViewName As String, ByVal clsExtendedtextboxCell As DataGridViewExtendedTextBoxCell,
                       ByVal keyData As Keys)
            Me.m_strDataGridViewName = strDataGridViewName

            Me.m_clsExtendedtextboxCell = clsExtendedtextboxCell

            Me.m_eKeyData = keyData
        End Sub
    End Class
    ''' <summary>
    ''' Built by DataGridViewDynamicComboBoxCell.SetValue. Value is the raw value passed to
    ''' SetValue, which is not necessarily the combo's current text.
    ''' </summary>
    Public Class ValueChangedEventArgs
        Private m_clsCell As DataGridViewDynamicComboBoxCell = Nothing
        Private m_clsComboBoxEditingControl As DataGridViewDynamicComboxEditingControl = Nothing
        Private m_clsValue As Object = Nothing

        Public Property Cell() As DataGridViewDynamicComboBoxCell
            Get
                Return m_clsCell
            End Get
            Set(ByVal value As DataGridViewDynamicComboBoxCell)
                m_clsCell = value
            End Set
        End Property

        Public Property ComboBoxEditingControl() As DataGridViewDynamicComboxEditingControl
            Get
                Return m_clsComboBoxEditingControl
            End Get
            Set(ByVal value As DataGridViewDynamicComboxEditingControl)
                m_clsComboBoxEditingControl = value
            End Set
        End Property

        Public Property Value() As Object
            Get
                Return Me.m_clsValue
            End Get
            Set(ByVal value As Object)
                m_clsValue = value
            End Set
        End Property
        Public Sub New(ByVal clsCell As DataGridViewDynamicComboBoxCell, ByVal clsComboBoxEditingControl As DataGridViewDynamicComboxEditingControl, ByVal value As Object)
            m_clsCell = clsCell
            m_clsComboBoxEditingControl = clsComboBoxEditingControl
            m_clsValue = value
        End Sub
    End Class
    ''' <summary>
    ''' Holds the dynamic combo cell that is about to be edited.
    ''' </summary>
    Public Class BeforeEditingControlShowingEventArgs
        Private m_clsEditingCell As DataGridViewDynamicComboBoxCell = Nothing
        Public Property EditingCell() As DataGridViewDynamicComboBoxCell
            Get
                Return m_clsEditingCell
            End Get
            Set(ByVal value As DataGridViewDynamicComboBoxCell)
                m_clsEditingCell = value
            End Set
        End Property
        Public Sub New(ByVal clsEditingCell As DataGridViewDynamicComboBoxCell)
            m_clsEditingCell = clsEditingCell
        End Sub
    End Class

    ''' <summary>
    ''' Holds the position, selection, text and value details of a combo selection change, together
    ''' with the corresponding values from the cell's own source. The constructor sets all eight
    ''' fields, and each one remains settable through its property.
    ''' </summary>
    Public Class VicoDataGridViewComboBoxSelectedIndexChangedEventArgs


#Region "class declarations"
        Private m_rowIndex As Integer = 0
        Private m_columnIndex As Integer = 0
        Private m_selectedIndex As Integer = -1
        Private m_text As String = String.Empty
        Private m_value As Object = Nothing
        Private m_selectedItem As Object = Nothing

        Private m_cellSourceValue As Object = Nothing
        Private m_cellSourceSelectedItem As Object = Nothing
#End Region

#Region "Properties"
        Public Property RowIndex() As Integer
            Get
                Return m_rowIndex
            End Get
            Set(ByVal value As Integer)
                m_rowIndex = value
            End Set
        End Property
        Public Property ColumnIndex() As Integer
            Get
                Return m_columnIndex
            End Get
            Set(ByVal value As Integer)
                m_columnIndex = value
            End Set
        End Property
        Public Property SelectedIndex() As Integer
            Get
                Return m_selectedIndex
            End Get
            Set(ByVal value As Integer)
                m_selectedIndex = value
            End Set
        End Property
        Public Property Text() As String
            Get
                Return m_text
            End Get
            Set(ByVal value As String)
                m_text = value
            End Set
        End Property
        Public Property Value() As Object
            Get
                Return Me.m_value
            End Get
            Set(ByVal value As Object)
                Me.m_value = value
            End Set
        End Property
        Public Property SelectedItem() As Object
            Get
                Return Me.m_selectedItem
            End Get
            Set(ByVal value As Object)
                Me.m_selectedItem = value
            End Set
        End Property
        Public Property CellSourceValue() As Object
            Get
                Return Me.m_cellSourceValue
            End Get
            Set(ByVal value As Object)
                Me.m_cellSourceValue = value
            End Set
        End Property
        Public Property CellSourceSelectedItem() As Object
            Get
                Return Me.m_cellSourceSelectedItem
            End Get
            Set(ByVal value As Object)
                Me.m_cellSourceSelectedItem = value
            End Set
        End Property
#End Region

#Region "Constructors"
        Public Sub New(ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByVal selectedIndex As Integer, ByVal text As String, ByVal value As Object, ByVal selectedItem As Object, ByVal cellSourceValue As Object, ByVal cellSourceSelectedItem As Object)
            Me.m_rowIndex = rowIndex
            Me.m_columnIndex = columnIndex
            Me.m_selectedIndex = selectedIndex
            Me.m_text = text
            Me.m_value = value
            Me.m_selectedItem = selectedItem
            Me.m_cellSourceValue = cellSourceValue
            Me.m_cellSourceSelectedItem = cellSourceSelectedItem
        End Sub
#End Region
    End Class
End Namespace
