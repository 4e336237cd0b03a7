' Provides a toolbar control for choosing how items are labelled: as text, as key, or as a
' combination of both. The dropdown menu's four checkable items and a click on the toolbar button
' both lead to ChangeDisplayMode. That method keeps exactly one item checked and raises
' DisplayModeChanged for the hosting code. The checked item is the only record of the current
' mode, so the button click reads it to decide the next mode.
Option Strict Off
Option Explicit On 

Imports com.sap.bi.et.common

Public Class BExTechTextDisplay
    Inherits System.Windows.Forms.UserControl

    Friend Enum DisplayMode
        [Text]
        Key
        TextKey
        KeyText
    End Enum

    Friend Event DisplayModeChanged(ByVal iMode As DisplayMode)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitDisplayMenu()
    End Sub

	Private WithEvents tbiDescription As New System.Windows.Forms.MenuItem
	Private WithEvents tbiTechnicalName As New System.Windows.Forms.MenuItem
	Private WithEvents tbiDescTechName As New System.Windows.Forms.MenuItem
	Private WithEvents tbiTechNameDesc As New System.Windows.Forms.MenuItem
	Private WithEvents ctxDisplayMenu As System.Windows.Forms.ContextMenu

    ''' <summary>
    ''' Clears all four checks before setting one, so exactly one item stays checked. The event is
    ''' raised even when the new mode equals the current one.
    ''' </summary>
    Private Sub ChangeDisplayMode(ByVal iNewMode As DisplayMode)
        tbiDescription.Checked = False
        tbiDescTechName.Checked = False
        tbiTechNameDesc.Checked = False
        tbiTechnicalName.Checked = False

        GetDisplayModeButton(iNewMode).Checked = True

        RaiseEvent DisplayModeChanged(iNewMode)
    End Sub

    ''' <summary>
    ''' Maps each of the four enum values to its own menu item, which ChangeDisplayMode uses to
    ''' check the right one.
    ''' </summary>
    Private Function GetDisplayModeButton(ByVal iMode As DisplayMode) As MenuItem
        Select Case iMode
            Case DisplayMode.Key
                Return tbiTechnicalName
            Case DisplayMode.KeyText
                Return tbiTechNameDesc
            Case DisplayMode.Text
                Return tbiDescription
			Case DisplayMode.TextKey
                Return tbiDescTechName
        End Select
    End Function

    Private Sub InitDisplayMenu()
		tbiDescription.Text = BExVariableTexts.Text
		tbiTechnicalName.Text = BExVariableTexts.Key
		tbiDescTechName.Text = BExVariableTexts.TextAndKey
		tbiTechNameDesc.Text = BExVariableTexts.KeyAndText

        ' The array order fixes the order in which the user sees the menu items.
        ctxDisplayMenu = new ContextMenu(New MenuItem() { tbiDescription, tbiTechnicalName, tbiDescTechName, tbiTechNameDesc})

        tblTechButton.DropDownMenu = ctxDisplayMenu
        tlbTechName.ImageList = BExSharedImageList.SmallImageList

        'Image index 30 contains the Mode Button icon
        tblTechButton.ImageIndex = 30
    End Sub

    ''' <summary>
    ''' Takes the same path as a menu click, so the hosting code also receives DisplayModeChanged
    ''' for the initial mode.
    ''' </summary>
    Friend Sub SetDefaultMode(ByVal iMode As DisplayMode)
        ChangeDisplayMode(iMode)
    End Sub

    Private Sub tbiDescription_Click(ByVal iSender As Object, ByVal iEventArgs As System.EventArgs) Handles tbiDescription.Click
        ChangeDisplayMode(DisplayMode.Text)
    End Sub

    Private Sub tbiDescTechName_Click(ByVal iSender As Object, ByVal iEventArgs As System.EventArgs) Handles tbiDescTechName.Click
        ChangeDisplayMode(DisplayMode.TextKey)
    End Sub

    Private Sub tbiTechnicalName_Click(ByVal iSender As Object, ByVal iEventArgs As System.EventArgs) Handles tbiTechnicalName.Click
        ChangeDisplayMode(DisplayMode.Key)
    End Sub

    Private Sub tbiTechNameDesc_Click(ByVal iSender As Object, ByVal iEventArgs As System.EventArgs) Handles tbiTechNameDesc.Click
        ChangeDisplayMode(DisplayMode.KeyText)
    End Sub

    ''' <summary>
    ''' Cycles the mode from Text to KeyText, then TextKey, then Key, then back to Text. The final
    ''' Else also covers the state where no item is checked yet, such as before SetDefaultMode, so
    ''' the first click then gives Text.
    ''' </summary>
    Private Sub tlbTechName_ButtonClick(ByVal iSender As Object, ByVal iEventArgs As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbTechName.ButtonClick
        Dim lMode As DisplayMode
        If tbiDescription.Checked Then
            lMode = DisplayMode.KeyText
        ElseIf tbiTechNameDesc.Checked Then
            lMode = DisplayMode.TextKey
        ElseIf tbiDescTechName.Checked Then
            lMode = DisplayMode.Key
        Else
            lMode = DisplayMode.Text
        End If

        ChangeDisplayMode(lMode)
    End Sub

End Class
