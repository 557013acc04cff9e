Imports System.ComponentModel
Imports System.Windows.Forms
Imports App.Logging
Imports Pelvera.Office.Application.UI.MacroFieldParenthesis

Namespace MacroDialogs
	''' <summary>
	''' Represents UI for variable field dialog.
	''' </summary>
	''' <remarks></remarks>
	Public NotInheritable Class MacroInsertForm

#Region " Member Variables "

		''' <summary>
		''' Holds the field parenthesis type used when inserting a field name.
		''' </summary>
		''' <remarks></remarks>
		Private m_oMacroFieldParenthesisType As Pelvera.Office.Application.UI.MacroFieldParenthesis = _
			DollarAndParenthesis

		''' <summary>
		''' Holds the message shown when the field code is invalid
		''' </summary>
		''' <remarks></remarks>
		Private m_sFieldCodeIsInvalidMessage As String = LocalizedText.Ә()

		''' <summary>
		''' Holds a value that determines whether OK button skips the validation
		''' </summary>
		''' <remarks></remarks>
		Private m_bNoValidationRequired As Boolean = False

#End Region

#Region " Properties "

		''' <summary>
		''' Sets value for the instructional text on the top of the control.
		''' </summary>
		''' <value>The new value of the text property.</value>
		''' <remarks></remarks>
		Public WriteOnly Property BannerText() As String
			Set(ByVal Value As String)
				BannerLabel.Text = Value
			End Set
		End Property

		''' <summary>
		''' Sets a value for instructional text on the bottom of the dialog.
		''' </summary>
		''' <value>The new value of the text property.</value>
		''' <remarks></remarks>
		Public WriteOnly Property ResultCaption() As String
			Set(ByVal Value As String)
				ResultLabel.Text = Value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the value for the field code in the textbox.
		''' </summary>
		''' <value>The new value of the text property.</value>
		''' <returns>The field code value in the textbox.</returns>
		''' <remarks></remarks>
		Public Property ResultText() As String
			Get
				Return ResultTextBox.Text
			End Get
			Set(ByVal Value As String)
				ResultTextBox.Text = Value
			End Set
		End Property

		''' <summary>
		''' Sets whether the OK button skips the validation of the field code.
		''' </summary>
		''' <value>The new value of m_bNoValidationRequired flag.</value>
		''' <remarks></remarks>
		Public WriteOnly Property SkipValidation() As Boolean
			Set(ByVal value As Boolean)
				m_bNoValidationRequired = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the message to be displayed to user if he clicks OK button with invalid 
		''' field code.
		''' </summary>
		''' <value>The new value of the text property.</value>
		''' <returns>The value of field code text property.</returns>
		''' <remarks>Empty or blank values are ignored.</remarks>
		Public Property WarningMessage() As String
			Get
				Return m_sFieldCodeIsInvalidMessage
			End Get
			Set(ByVal Value As String)
				' Nothing, empty and whitespace-only values are ignored, so the warning dialog
				' always keeps a non-blank message.
				If Not Value Is Nothing Then
					If Not Value.Trim = String.Empty Then
						m_sFieldCodeIsInvalidMessage = Value
					End If
				End If
			End Set
		End Property

		''' <summary>
		''' Gets or sets the value for field parenthesis type.
		''' </summary>
		''' <value>The new value of the field parenthesis type.</value>
		''' <returns>The value of field parenthesis type property.</returns>
		''' <remarks></remarks>
		Public Property FieldStyle() As Pelvera.Office.Application.UI. _
			MacroFieldParenthesis
			Get
				Return Me.m_oMacroFieldParenthesisType
			End Get
			Set(ByVal value As Pelvera.Office.Application.UI.MacroFieldParenthesis)
				Me.m_oMacroFieldParenthesisType = value
			End Set
		End Property

#End Region

#Region " Methods "

		''' <summary>
		''' Sets the listview column names.
		''' </summary>
		''' <param name="firstColumnHeader">first column name in the listview control.</param>
		''' <param name="secondColumnHeader">second column name in the listview control.</param>
		''' <remarks></remarks>
		Public Sub SetColumnHeaders(ByVal firstColumnHeader As String, ByVal secondColumnHeader As String)

			' Clearing first replaces the designer's two columns with two new ones, each 190
			' pixels wide.
			FieldListView.Columns.Clear()

			FieldListView.Columns.Add(firstColumnHeader, 190)
			FieldListView.Columns.Add(secondColumnHeader, 190)

		End Sub

		' <summary>
		' Inherits the OnShown method of Form class.
		' </summary>
		' <param name="e">Instance of EventArgs Class.</param>
		' <remarks></remarks>
		Protected Overrides Sub OnShown(ByVal e As EventArgs)
			Try

				' The first item is selected and focused so Insert and Enter work without a click.
				' Insertion reads FocusedItem, not the selection. Because the list sorts
				' ascending, item 0 is the alphabetically first name, not the first dictionary
				' entry.
				If FieldListView.Items.Count > 0 Then
					' Set the first item in the field names listview as focused.
					With FieldListView.Items(0)
						.Selected = True
						.Focused = True
					End With
				End If

			Catch oException As Exception
				LogManager.ActiveLogger.WriteToLog(LocalizedText.ҳ(), LocalizedText.һ(), oException.Message)
			Finally
				' The base call sits in Finally so the Shown event is raised even when focusing
				' fails.
				MyBase.OnShown(e)
			End Try
		End Sub

		''' <summary>
		''' Launches this dialog and sets the fieldname in the fieldname textbox if it is specified.
		''' </summary>
		''' <param name="sFieldCode">Specifies the fieldname value to be set in the fieldname 
		''' textbox.</param>
		''' <param name="iWin">The handle to the owner window of this form</param>
		''' <returns>Holds the dialog reply value.</returns>
		''' <remarks></remarks>
		Public Function ShowInputDialog(ByVal sFieldCode As String, ByVal iWin As IWin32Window) _
			As DialogResult

			' Set fieldname value, if any, with the fieldname textbox.
			Me.ResultTextBox.Text = sFieldCode

			Return MyBase.ShowDialog(iWin)

		End Function

#Region " Constructors "

		''' <summary>
		''' Default constructor.
		''' </summary>
		''' <remarks></remarks>
		Public Sub New()

			'This call is required by the Windows Form Designer.
			InitializeComponent()

		End Sub

		''' <summary>
		''' Constructor that instantiates a new instance of the <see cref="MacroInsertForm"/> class by 
		''' setting the fieldnames listview with the specified dictionary collection.
		''' </summary>
		''' <param name="dictFieldNames">Contains the field names and field displaynames.</param>
		''' <remarks></remarks>
		Public Sub New(ByVal dictFieldNames As Dictionary(Of String, String))

			' Me.New() must run first, because InitializeComponent creates the controls the
			' following calls use.
			Me.New()

			'Add the field names to the listview.
			PopulateMacroFieldNamesListView(dictFieldNames)

			' disable the insert button based on the no of items in the listview.
			EnableDisableInsertButton()

		End Sub

		''' <summary>
		''' Constructor that intializes a new instance of the <see cref="MacroInsertForm"/> class 
		''' setting the specified title value in the label control, fieldcode name in the fieldcode 
		''' text box and setting the fieldnames listview with the <paramref name="dictFieldNames"/>.
		''' </summary>
		''' <param name="sWindowTitle">Specifies the instructional text shown on top of the dialog.</param>
		''' <param name="sQuestionText">Specifies the initial text of the field code textbox.</param>
		''' <param name="dictFieldNames">Contains the field names and field displaynames.</param>
		''' <remarks></remarks>
		Public Sub New(ByVal sWindowTitle As String, ByVal sQuestionText As String, _
			ByVal dictFieldNames As Dictionary(Of String, String))

			' This constructor is to add a new field.
			Me.New(dictFieldNames)

			' This overwrites the designer's banner text.
			Me.BannerLabel.Text = sWindowTitle

			Me.ResultTextBox.Text = sQuestionText

		End Sub

		''' <summary>
		''' Inserts the field name to the field code textbox if any item is focused in the listview  
		''' by appending a symbol based on the specified parenthesis type value.
		''' </summary>
		''' <param name="parenthesisType">Field parenthesis type value</param>
		''' <remarks></remarks>
		Private Sub AppendFieldNameInFieldCodeTextBox( _
			ByVal parenthesisType As Pelvera.Office.Application.UI.MacroFieldParenthesis)

			Try

				' Nothing is inserted when no item has focus. SelectedText replaces the current
				' selection, or inserts at the caret when nothing is selected.
				If Not FieldListView.FocusedItem Is Nothing Then

					' Build field code text by appending field parenthesis type.
					Select Case parenthesisType

						Case DollarAndParenthesis
							' The focused item's text is the dictionary key and is wrapped in an
							' opening and closing string chosen by the style.
							ResultTextBox.SelectedText = LocalizedText.ҝ() & FieldListView.FocusedItem.Text & LocalizedText.Ң()

						Case AngleParenthesis
							ResultTextBox.SelectedText = LocalizedText.ң() & FieldListView.FocusedItem.Text & LocalizedText.Ү()

						Case SquareBrackets
							ResultTextBox.SelectedText = LocalizedText.ү() & FieldListView.FocusedItem.Text & LocalizedText.Ұ()

						Case FlowerBraces
							ResultTextBox.SelectedText = LocalizedText.ұ() & FieldListView.FocusedItem.Text & LocalizedText.Ҳ()

					End Select

				End If

			Catch ex As Exception
				LogManager.ActiveLogger.WriteToLog( _
					LocalizedText.ҳ(), _
					LocalizedText.Ҹ(), _
					ex.Message)

			End Try

		End Sub

		''' <summary>
		''' Populates the fieldnames listview with the dictionary values.
		''' </summary>
		''' <param name="dictFieldNames">Contains the field names and field displaynames.</param>
		''' <remarks></remarks>
		Private Sub PopulateMacroFieldNamesListView(ByVal dictFieldNames As Dictionary( _
			Of String, String))

			Dim objLVI As ListViewItem 'ListView item
			Dim mItem As KeyValuePair(Of String, String) ' KeyValue pair item

			Try

				' A Nothing dictionary throws here. The outer handler logs it, and the list stays
				' empty, which leaves Insert disabled.
				For Each mItem In dictFieldNames

					' The inner Try skips a failing entry and keeps adding the rest.
					Try

						' The key is shown in the first column and the value as a sub item in the
						' second.
						objLVI = New ListViewItem(mItem.Key, 0)

						objLVI.SubItems.Add(mItem.Value)

						' Add the listview item to the field names listview.
						FieldListView.Items.AddRange(New ListViewItem() {objLVI})

					Catch ex As Exception
						LogManager.ActiveLogger.WriteToLog( _
							LocalizedText.ҳ(), _
							LocalizedText.ҹ(), _
							LocalizedText.Һ(), _
							ex.Message)

					End Try

				Next

			Catch ex As Exception
				LogManager.ActiveLogger.WriteToLog( _
					LocalizedText.ҳ(), _
					LocalizedText.ҹ(), _
					ex.Message)

			End Try

		End Sub

		''' <summary>
		''' Enables/disables the insert button based on the no of items in the macro field names 
		''' listview.
		''' </summary>
		''' <remarks></remarks>
		Private Sub EnableDisableInsertButton()

			' An empty list keeps Insert disabled. The designer also starts it disabled, so the
			' parameterless constructor leaves it off.
			InsertButton.Enabled = (FieldListView.Items.Count > 0)

		End Sub

		''' <summary>
		''' Validates the fieldcode value in the textbox control.
		''' </summary>
		''' <returns>Returns true if the field code value is valid otherwise returns false</returns>
		''' <remarks></remarks>
		Private Function ValidateFieldCode() As Boolean

			' Text that is only whitespace counts as empty and brings up the warning.
			If String.IsNullOrEmpty(ResultTextBox.Text.Trim()) Then
				MessageBox.Show( _
					Me.m_sFieldCodeIsInvalidMessage, _
					LogManager.ActiveLogger.ProductName, _
					MessageBoxButtons.OK, _
					MessageBoxIcon.Exclamation)

				Return False

			End If

			Return True

		End Function

#End Region

#End Region

#Region " Events And Delegates "

		''' <summary>
		''' Inserts the selected field name from the listview into the field code textbox.
		''' </summary>
		''' <param name="sender">The instance containing the event data.</param>
		''' <param name="e">The <see cref=" EventArgs "/> that contains the event data.</param>
		''' <remarks></remarks>
		Private Sub MacroFieldsInsertButton_Click( _
			ByVal sender As System.Object, ByVal e As System.EventArgs) _
			Handles InsertButton.Click

			AppendFieldNameInFieldCodeTextBox( _
				Me.m_oMacroFieldParenthesisType)

		End Sub

		''' <summary>
		''' Inserts the selected field name from the listview into the field code textbox when 
		''' activates the item by clicking enter key, keyboard space bar or double click of the mouse.
		''' </summary>
		''' <param name="sender">The instance containing the event data.</param>
		''' <param name="e">The <see cref="EventArgs"/> that contains the event data.</param>
		''' <remarks></remarks>
		Private Sub MacroFieldsCurrentListView_ItemActivate( _
			ByVal sender As System.Object, ByVal e As System.EventArgs) _
			Handles FieldListView.ItemActivate

			' Holds the field parenthesis type to be inserted between the field name.
			AppendFieldNameInFieldCodeTextBox( _
				Me.m_oMacroFieldParenthesisType)

		End Sub

		''' <summary>
		''' Handles the click event of the ok button in the Macro Field dialog. Performs 
		''' the validation for macro field name validation.
		''' </summary>
		''' <param name="sender">The instance containing the event data.</param>
		''' <param name="e">The <see cref="EventArgs"/> that contains the event data.</param>
		''' <remarks></remarks>
		Private Sub MacroFieldsOKButton_Click( _
			ByVal sender As System.Object, ByVal e As System.EventArgs) _
			Handles ConfirmButton.Click

			' OrElse skips both the check and the warning when SkipValidation is set.
			' ConfirmButton has no DialogResult of its own, so a failed check keeps the dialog
			' open.
			If m_bNoValidationRequired OrElse ValidateFieldCode() Then

				' OK clicked. So, set the dialog result value.
				Me.DialogResult = DialogResult.OK

			End If

		End Sub

#End Region

	End Class

End Namespace
