' Stand-in for the selector dialogs (com.sap.bi.et.selector.BExSelectorDialog), an outside assembly
' that can't be had: the dropdown the variable screen shows per variable and the selector dialog the
' personalize dialog opens. Only the members the dialogs call are here.

Imports com.sap.bi.et.selector.api

Namespace com.sap.bi.et.selector.BExSelectorDialog

    ''' <summary>
    ''' A value offered in a list, shown in its context's display format.
    ''' </summary>
    Friend Class ValueItem
        Friend Key As String
        Private pText As String
        Private pContext As SelContext

        Friend Sub New(ByVal iKey As String, ByVal iText As String, ByVal iContext As SelContext)
            Key = iKey
            pText = iText
            pContext = iContext
        End Sub

        Public Overrides Function ToString() As String
            Return pContext.FormatValue(Key, pText)
        End Function
    End Class

    ''' <summary>
    ''' Shows its selections. Entering the box reports the selection it holds and lists the values
    ''' of the context it holds; opening the list first asks for the context (ContextNeeded). A
    ''' picked value, or typed entries where it is editable and as far as the multiplicities
    ''' allow, become the selection and raise SelectionChanged.
    ''' </summary>
    Public Class SelUICtrlDDBox
        Inherits UserControl
        Implements ISelSelector

        Public Event ContextNeeded(ByVal iSender As Object)
        Public Event SelectionChanged(ByVal iSender As Object)

        Private WithEvents pComboBox As New ComboBox
        Private pContext As SelContext
        Private pSelections As ISelFullSelectedValues
        Private pShownText As String = ""
        Public IsEditable As Boolean

        Public Sub New()
            pComboBox.Dock = DockStyle.Fill
            Controls.Add(pComboBox)
        End Sub

        Public Property SelectorContext() As SelContext Implements ISelSelector.SelectorContext
            Get
                Return pContext
            End Get
            Set(ByVal Value As SelContext)
                pContext = Value
                ShowSelections()
            End Set
        End Property

        Public Property Selections() As ISelFullSelectedValues Implements ISelSelector.Selections
            Get
                Return pSelections
            End Get
            Set(ByVal Value As ISelFullSelectedValues)
                pSelections = Value
                ShowSelections()
            End Set
        End Property

        Public Sub ChangeDisplayFormat(ByVal iFormat As SELTPresentation)
            pContext.DisplayFormat = iFormat
            ShowSelections()
        End Sub

        Private Sub ShowSelections()
            If pContext Is Nothing Then Exit Sub
            pShownText = pContext.FormatSelections(pSelections)
            pComboBox.Text = pShownText
        End Sub

        Private Sub ChangeSelections(ByVal iSelections As ISelFullSelectedValues)
            Selections = iSelections
            RaiseEvent SelectionChanged(Me)
        End Sub

        Private Sub Report(ByVal iContextNeeded As Boolean)
            If iContextNeeded Then RaiseEvent ContextNeeded(Me)
            RaiseEvent SelectionChanged(Me)
            pComboBox.Items.Clear()
            For Each lValue As DictionaryEntry In pContext.GetValues()
                pComboBox.Items.Add(New ValueItem(CStr(lValue.Key), CStr(lValue.Value), pContext))
            Next
            pComboBox.Text = pShownText
        End Sub

        ''' <summary>
        ''' Mono focuses the box before a click opens the list, and opens it only with items,
        ''' sized to them: entering fills the list first, from the context held, without asking
        ''' for one, as the screen then writes its values into the variables.
        ''' </summary>
        Private Sub pComboBox_Enter(ByVal iSender As Object, ByVal iEventArgs As EventArgs) Handles pComboBox.Enter
            Report(False)
        End Sub

        Private Sub pComboBox_DropDown(ByVal iSender As Object, ByVal iEventArgs As EventArgs) Handles pComboBox.DropDown
            Report(True)
        End Sub

        Private Sub pComboBox_SelectionChangeCommitted(ByVal iSender As Object, ByVal iEventArgs As EventArgs) Handles pComboBox.SelectionChangeCommitted
            Dim lItem As ValueItem = TryCast(pComboBox.SelectedItem, ValueItem)
            If lItem Is Nothing Then Exit Sub
            Dim lSelections As New SelSelectedValues(pContext.SelectionObject.TechName)
            lSelections.Add(pContext.CreateValue(lItem.Key))
            ChangeSelections(lSelections)
        End Sub

        ''' <summary>
        ''' Typed entries count where the box is editable; elsewhere the shown selection returns.
        ''' </summary>
        Private Sub pComboBox_Validated(ByVal iSender As Object, ByVal iEventArgs As EventArgs) Handles pComboBox.Validated
            If pComboBox.Text = pShownText OrElse pContext Is Nothing Then Exit Sub
            If IsEditable Then
                ChangeSelections(pContext.Allowed(pContext.ParseEntries(pComboBox.Text)))
            Else
                ShowSelections()
            End If
        End Sub

        Private Sub pComboBox_KeyPress(ByVal iSender As Object, ByVal iEventArgs As KeyPressEventArgs) Handles pComboBox.KeyPress
            If iEventArgs.KeyChar = Chr(Keys.Enter) Then
                pComboBox_Validated(iSender, iEventArgs)
            End If
            iEventArgs.Handled = Not IsEditable
        End Sub
    End Class

    ''' <summary>
    ''' A modal dialog on the context's InfoObject: its values, and the selections as entries that
    ''' can be typed; double-clicking a value adds it.
    ''' </summary>
    Public Class SelUIDialog
        Inherits Form

        Public SelectorContext As SelContext
        Public Selections As ISelFullSelectedValues
        Private WithEvents lstValues As New ListBox
        Private txtEntries As New TextBox
        Private cmdOk As New Button
        Private cmdCancel As New Button

        Public Sub New()
            lstValues.Name = "lstValues"
            lstValues.SetBounds(8, 8, 304, 160)
            txtEntries.Name = "txtEntries"
            txtEntries.SetBounds(8, 176, 304, 20)
            cmdOk.Name = "cmdOk"
            cmdOk.Text = "OK"
            cmdOk.DialogResult = DialogResult.OK
            cmdOk.SetBounds(144, 204, 80, 24)
            cmdCancel.Name = "cmdCancel"
            cmdCancel.Text = "Cancel"
            cmdCancel.DialogResult = DialogResult.Cancel
            cmdCancel.SetBounds(232, 204, 80, 24)
            Controls.AddRange(New Control() {lstValues, txtEntries, cmdOk, cmdCancel})
            AcceptButton = cmdOk
            CancelButton = cmdCancel
            ClientSize = New Size(320, 236)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
        End Sub

        ''' <summary>
        ''' True with Selections holding the entries on OK; False, leaving them, on Cancel.
        ''' </summary>
        Public Function ShowSelector() As Boolean
            Text = SelectorContext.SelectionObject.TechName
            For Each lValue As DictionaryEntry In SelectorContext.GetValues()
                lstValues.Items.Add(New ValueItem(CStr(lValue.Key), CStr(lValue.Value), SelectorContext))
            Next
            txtEntries.Text = SelectorContext.FormatSelections(Selections)
            If ShowDialog() <> DialogResult.OK Then Return False
            Selections = SelectorContext.ParseEntries(txtEntries.Text)
            Return True
        End Function

        Private Sub lstValues_DoubleClick(ByVal iSender As Object, ByVal iEventArgs As EventArgs) Handles lstValues.DoubleClick
            If lstValues.SelectedItem Is Nothing Then Exit Sub
            txtEntries.Text = If(Trim(txtEntries.Text) = "", "", txtEntries.Text & ";") & "[" & CType(lstValues.SelectedItem, ValueItem).Key & "]"
        End Sub
    End Class

End Namespace
