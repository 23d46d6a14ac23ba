#Region "Namespaces"

Imports System.ComponentModel
Imports System.Security.Permissions
Imports Infragistics.Shared

#End Region ' Namespaces

#Region "EditBoxBase"

''' <summary>
''' Abstract text box used as an in-place editor for an UltraGridBase owner. Key and click
''' events go to the owner before the text box's own handling. Derived classes report
''' IsDroppedDown.
''' </summary>
<ToolboxItem(False)> _
Public MustInherit Class EditBoxBase
    Inherits System.Windows.Forms.TextBox

#Region "Constants"

    ''' <summary>
    ''' Raw Win32 virtual key codes and window message ids. They are compared directly against
    ''' msg.WParam and msg.Msg.
    ''' </summary>
    Protected Const VK_F4 As Int32 = &H73
    Protected Const VK_TAB As Int32 = 9
    Protected Const VK_RETURN As Int32 = 13
    Protected Const VK_PRIOR As Int32 = &H21        ' PAGE UP key
    Protected Const VK_NEXT As Int32 = &H22         ' PAGE DOWN key
    Protected Const VK_END As Int32 = &H23
    Protected Const VK_HOME As Int32 = &H24
    Protected Const VK_UP As Int32 = &H26
    Protected Const VK_DOWN As Int32 = &H28
    Protected Const VK_ESCAPE As Int32 = 27

    Protected Const WM_KEYDOWN As Int32 = &H100
    Protected Const WM_KEYUP As Int32 = &H101
    Protected Const WM_CHAR As Int32 = &H102
    Protected Const WM_LBUTTONDOWN As Int32 = &H201
    Protected Const WM_RBUTTONDOWN As Int32 = &H204
    Protected Const VK_RIGHT As Int32 = 39
    Protected Const VK_LEFT As Int32 = 37

#End Region ' Constants 

#Region "Abstract Members"

    ''' <summary>
    ''' When a WM_KEYDOWN for Home or End arrives, it goes to the owner only while this is True.
    ''' Otherwise the text box moves the caret.
    ''' </summary>
    Friend MustOverride ReadOnly Property IsDroppedDown() As Boolean

#End Region ' Abstract Members

#Region "Private Members"
    Protected gridControl As UltraGridBase = Nothing
    ''' <summary>
    ''' Holds the character from the last OnKeyPress, or 127 after a Delete key down. OnKeyUp
    ''' resets it to Chr(0), so it only reflects the key currently being pressed.
    ''' </summary>
    Private pressedChar As Char = Chr(0)
    Private m_inAutoEditMode As Boolean = False
    Private m_autoSizeEdit As Boolean = False
    ''' <summary>
    ''' Set when ProcessDialogKey consumed a WM_KEYDOWN, so the WM_CHAR that the same key
    ''' produces is swallowed. It is cleared on every key down, char and key up that reaches the
    ''' routing below.
    ''' </summary>
    Private lastProcessedDialogKeyChar As Char = Chr(0)

#End Region ' Private Members

#Region "Constructor"

    ' Constructor
    Friend Sub New(ByVal gridControl As UltraGridBase)
        ' The owner is required, because every forwarding and measuring member uses it without
        ' a check.
        If gridControl Is Nothing Then
            Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_123"), SR.GetString("LE_ArgumentNullException_326"))
        End If
        Me.gridControl = gridControl
        Me.BorderStyle = BorderStyle.None
        Me.HideSelection = True
        ' With AutoSize off, the text box does not pick its own height from the font. Only the
        ' owner and PerformAutoSizeEdit set the size.
        Me.AutoSize = False
    End Sub ' New

#End Region ' Constructor

#Region "OnGotFocus"

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)

        ' All text is selected on focus, so the first typed character replaces the whole
        ' value.
        Me.SelectionStart = 0
        Me.SelectionLength = Me.Text.Length
    End Sub

#End Region ' OnGotFocus

#Region "WndProcHelper"

    ' Catch mouse messages so that mouse does not mess up the
    ' selection
    Friend Sub WndProcHelper(ByRef msg As Message)
        ' A left click on an unfocused editor only focuses it. The message is not passed on,
        ' so the caret is not placed and the select-all from OnGotFocus stays.
        If msg.Msg = EditBoxBase.WM_LBUTTONDOWN AndAlso Not Me.Focused Then

            Try
                If DisposableObject.HasSamePublicKey(Me.GetType) Then
                    Dim perm As New UIPermission(UIPermissionWindow.AllWindows)
                    perm.Assert()
                End If
                ' Any exception from the permission assert or from Focus is swallowed, and the
                ' message is still dropped.
                Me.Focus()
            Catch ' default
            End Try

            Return
        ElseIf msg.Msg = EditBoxBase.WM_RBUTTONDOWN AndAlso Not Me.Focused AndAlso SystemInformation.MouseButtonsSwapped Then
            Try
                If DisposableObject.HasSamePublicKey(Me.GetType) Then
                    Dim perm As New UIPermission(UIPermissionWindow.AllWindows)
                    perm.Assert()
                End If
                Me.Focus()
            Catch ' default
            End Try
            Return
        End If

        MyBase.WndProc(msg)
    End Sub

#End Region ' WndProcHelper

#Region "AutoSizeEdit"

    ''' <summary>
    ''' Indicates if the edit expands horizontally and vertically to fit the content.
    ''' </summary>
    Public Property AutoSizeEdit() As Boolean
        Get
            Return Me.m_autoSizeEdit
        End Get
        Set(ByVal Value As Boolean)
            ' Only stores the flag. Nothing is resized until PerformAutoSizeEdit is called.
            If Value <> Me.m_autoSizeEdit Then
                Me.m_autoSizeEdit = Value
            End If
        End Set
    End Property

#End Region ' AutoSizeEdit

#Region "InAutoEditMode"

    ' Indicates if edit had just been put into the AutoEdit mode. It is used
    ' by UltraGrid to prevent exiting the AutoEdit mode immediately
    Friend Property InAutoEditMode() As Boolean
        Get
            Return Me.m_inAutoEditMode
        End Get
        Set(ByVal value As Boolean)
            If value <> Me.m_inAutoEditMode Then
                Me.m_inAutoEditMode = value
            End If
        End Set
    End Property

#End Region ' InAutoEditMode

#Region "Event Overrides"

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' Only UltraGrid owners receive forwarded clicks. Other owners, such as UltraCombo, do
        ' not.
        Dim grid As UltraGrid = TryCast(Me.gridControl, UltraGrid)
        If Not grid Is Nothing Then
            grid.OnClickForwarded(e)
        End If

        MyBase.OnClick(e)
    End Sub ' OnClick

    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)

        Dim grid As UltraGrid = TryCast(Me.gridControl, UltraGrid)
        If Not grid Is Nothing Then
            grid.OnDoubleClickForwarded(e)
        End If

        MyBase.OnDoubleClick(e)
    End Sub ' OnDoubleClick

#End Region ' Event Overrides

#Region "PerformAutoSizeEdit"

    ' Expands or shrinks the edit horizontally
    ' and vertically depending on the contents of the edit.
    Friend Sub PerformAutoSizeEdit()
        ' Grows the editor to fit its text and then clamps it to the far edges of the active
        ' scroll regions. The size is reduced only by that clamp.
        Dim editText As String = Me.Text
        Dim clipRight As Int32 = gridControl.ActiveColScrollRegion.ClippedExtent + _
            gridControl.ActiveColScrollRegion.Left
        Dim clipBottom As Int32 = gridControl.ActiveRowScrollRegion.ClippedExtent + _
            gridControl.ActiveRowScrollRegion.Top
        Dim rectEdit As New Rectangle(Me.Location, Me.Size)

        ' Auto-sizing switches on a single-line frame, and this method never removes it.
        Me.BorderStyle = BorderStyle.FixedSingle
        Dim gr As System.Drawing.Graphics = DrawUtility.GetCachedGraphics(gridControl)
        Dim extraPadding As Int32 = 4

        Dim textExtent As Size = Me.MeasureText(editText)
        ' One "W" width is added so there is room for the next character before the next
        ' resize. For example, text 100 wide plus a "W" 12 wide gives 112. That exceeds 80 -
        ' 4, so the width becomes 116.
        textExtent.Width += gr.MeasureString("W", Me.Font).ToSize().Width
        If textExtent.Width > (rectEdit.Width - extraPadding) Then
            rectEdit.Width = textExtent.Width + extraPadding
        End If
        If rectEdit.Right > clipRight Then
            rectEdit.Width = clipRight - rectEdit.Left
        End If
        If Me.Multiline Then
            ' Height is measured with wrapping at the width chosen above, plus one line height
            ' and 2 pixels.
            textExtent = gr.MeasureString(editText, Me.Font, rectEdit.Width).ToSize()
            textExtent.Height += (gr.MeasureString("W", Me.Font).ToSize().Height + 2)

            If textExtent.Height > rectEdit.Height Then
                rectEdit.Height = textExtent.Height + extraPadding
            End If
            If rectEdit.Bottom > clipBottom Then
                rectEdit.Height = clipBottom - rectEdit.Top
            End If
        End If
        Me.Location = rectEdit.Location
        Me.Size = rectEdit.Size

        ' release the graphics object
        DrawUtility.ReleaseCachedGraphics(gr)

    End Sub

#End Region ' PerformAutoSizeEdit

#Region "MeasureText"

    Friend Function MeasureText(ByVal text As String) As Size
        ' The grid's bounds serve as the layout area, so the result is limited by the grid's
        ' size.
        Return MeasureText(text, New Rectangle(gridControl.Left, gridControl.Top, gridControl.Width, gridControl.Height))
    End Function ' MeasureText 

    ' Returns the size required to draw the text
    Friend Function MeasureText(ByVal text As String, ByVal rect As Rectangle) As Size
        ' Nothing or empty text measures as 0 x 0 without taking a Graphics.
        If text Is Nothing OrElse text.Length = 0 Then
            Return New Size(0, 0)
        End If

        Dim gr As System.Drawing.Graphics = DrawUtility.GetCachedGraphics(gridControl)
        ' One range spans the whole string, so regions(0) is the bounding region of all of it.
        Dim ranges() As CharacterRange = {New CharacterRange(0, text.Length)}
        Dim measureFormat As New StringFormat
        measureFormat.SetMeasurableCharacterRanges(ranges)
        Dim regions() As System.Drawing.Region = gr.MeasureCharacterRanges(text, Me.Font, CType(rect, RectangleF), measureFormat)
        Dim textBounds As RectangleF = regions(0).GetBounds(gr)

        regions(0).Dispose()
        measureFormat.Dispose()
        DrawUtility.ReleaseCachedGraphics(gr)

        ' Fix truncates, so a width of 57.8 becomes 57.
        Return New Size(CInt(Fix(textBounds.Width)), CInt(Fix(textBounds.Height)))
    End Function ' MeasureText 


#End Region ' MeasureText

#Region "CanEnterAutoEditMode"

    ' Returns true when the pressed key is not one of the
    ' special ones, like Backspace, Del, Enter, Tab etc.
    Protected Function CanEnterAutoEditMode() As Boolean
        ' 127 is the DEL character that OnKeyDown records for the Delete key. With no key
        ' held, pressedChar is Chr(0) and the result is True.
        Return ControlChars.Back <> pressedChar AndAlso _
            ChrW(127) <> pressedChar AndAlso _
            ControlChars.Lf <> pressedChar AndAlso _
            ControlChars.Cr <> pressedChar AndAlso _
            Not (ControlChars.Tab = pressedChar)
    End Function ' CanEnterAutoEditMode

#End Region ' CanEnterAutoEditMode

#Region "AutoEditHelper"

    ' Selects the portion of the text that was not typed but
    ' was part of the match
    Protected Sub AutoEditHelper(ByVal matchedText As String)
        ' Select the portion of the matched text
        Dim selStart As Int32 = MyBase.SelectionStart
        ' Only acts when the caret is at the end of the text. The typed prefix stays
        ' unselected and the completed tail is selected. For example, typing "ab" against the
        ' match "abc" leaves selection start 2 and length 1.
        If selStart = Me.Text.Length Then
            Try
                Me.Text = matchedText
                MyBase.SelectionStart = selStart
                Me.SelectionLength = Me.Text.Length - selStart
            Catch
                ' ignore exceptions
            End Try
        End If
    End Sub ' AutoEditHelper

#End Region ' AutoEditHelper

#Region "OnKeyDown"

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' The owner sees every key down before the text box does.
        gridControl.OnKeyDownForwarded(e)

        ' from the OS there is only Keys.Delete (WM_KEYDOWN with VK_DELETE msg) and 
        ' WM_CHAR with _WParam set to 127 char (DEL ascii char). To differentiate between pressing
        ' the actual DEL key versus just WM_CHAR messages set on the control, this private var is used in
        ' the CanEnterAutoEditMode method. 
        If e.KeyCode = Keys.Delete Then
            ' This is set after forwarding, so the owner's handler still sees the previous
            ' value.
            pressedChar = ChrW(127)
        End If

        MyBase.OnKeyDown(e)
    End Sub

#End Region ' OnKeyDown

#Region "OnKeyPress"

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        gridControl.OnKeyPressForwarded(e)

        ' Updated after the owner has seen the key press.
        pressedChar = e.KeyChar
        MyBase.OnKeyPress(e)
    End Sub

#End Region ' OnKeyPress 

#Region "OnKeyUp"

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        gridControl.OnKeyUpForwarded(e)

        pressedChar = Chr(0)
        MyBase.OnKeyUp(e)
    End Sub

#End Region ' OnKeyUp 

#Region "IsNavigationalKey"

    Private Function IsNavigationalKey(ByVal key As Int32) As Boolean
        ' If you press VK_RETURN or VK_ESCAPE on a combo that has
        ' a dropped down list, then the list should process those
        ' keys...
        '
        If (key = VK_RETURN OrElse key = VK_ESCAPE) AndAlso TypeOf gridControl Is UltraCombo AndAlso CType(gridControl, UltraCombo).IsDroppedDown Then
            Return True
        End If

        ' Home, End, F4, and Enter or Escape without a dropped-down combo are not
        ' navigational, so ProcessDialogKey gets them first.
        Select Case key
            Case VK_TAB, _
                 VK_LEFT, _
                 VK_RIGHT, _
                 VK_UP, _
                 VK_DOWN
                Return True
        End Select

        Return False
    End Function

#End Region ' IsNavigationalKey

#Region "GetKeyDataFromWParam"

    ''' <summary>
    ''' Returns False and keyData 0 for anything outside these eight codes. For these keys the
    ''' Keys values equal the virtual key codes.
    ''' </summary>
    Private Function GetKeyDataFromWParam(ByVal wParam As Int32, ByRef keyData As Keys) As Boolean
        Dim handled As Boolean = True

        keyData = CType(0, Keys)

        Select Case wParam
            Case VK_HOME
                keyData = CType(VK_HOME, Keys)
            Case VK_END
                keyData = CType(VK_END, Keys)
            Case VK_UP
                keyData = CType(VK_UP, Keys)
            Case VK_DOWN
                keyData = CType(VK_DOWN, Keys)
            Case VK_ESCAPE
                keyData = CType(VK_ESCAPE, Keys)
            Case VK_F4
                keyData = CType(VK_F4, Keys)
            Case VK_TAB
                keyData = CType(VK_TAB, Keys)
            Case VK_RETURN
                keyData = CType(VK_RETURN, Keys)
            Case Else
                handled = False
        End Select

        Return handled
    End Function

#End Region ' GetKeyDataFromWParam

#Region "PreProcessMessageHelper"

    Friend Function PreProcessMessageHelper(ByRef msg As Message) As Boolean
        ' While Alt is held, every message keeps the standard text box preprocessing.
        If (Control.ModifierKeys And Keys.Alt) = Keys.Alt Then
            Return MyBase.PreProcessMessage(msg)
        End If

        Dim wParam As Keys

        If msg.Msg = EditBoxBase.WM_KEYDOWN OrElse _
           msg.Msg = EditBoxBase.WM_CHAR OrElse _
           msg.Msg = EditBoxBase.WM_KEYUP Then
            ' Do we need to process this msg
            If Me.GetKeyDataFromWParam(CInt(msg.WParam), wParam) Then
                Dim isProcessed As Boolean = False
                If msg.Msg = EditBoxBase.WM_KEYDOWN Then
                    ' Each key down starts with no character pending to swallow.
                    lastProcessedDialogKeyChar = Chr(0)

                    ' Do not route this key to edit, if it is mapped to a command
                    Dim routeToEditorIfMappedKeyData As Boolean = True

                    If gridControl IsNot Nothing AndAlso TypeOf gridControl Is UltraGrid Then
                        Dim grid As UltraGrid = CType(gridControl, UltraGrid)
                        ' A key mapped to an owner action in the current state, with the held
                        ' modifiers included, skips both ProcessDialogKey and the Ctrl+Tab
                        ' shortcut. It goes to key preview instead.
                        If grid.KeyActionMappings.IsKeyMapped(wParam Or Control.ModifierKeys, CLng(grid.CurrentState)) Then
                            routeToEditorIfMappedKeyData = False
                        End If
                    End If

                    If gridControl IsNot Nothing AndAlso TypeOf gridControl Is UltraCombo Then
                        Dim combo As UltraCombo = CType(gridControl, UltraCombo)
                        If combo.KeyActionMappings.IsKeyMapped(wParam Or Control.ModifierKeys, CLng(combo.CurrentState)) Then
                            routeToEditorIfMappedKeyData = False
                        End If
                    End If

                    ' Ctrl+Tab is left to the base processing.
                    If routeToEditorIfMappedKeyData AndAlso wParam = Keys.Tab AndAlso (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                        Return MyBase.PreProcessMessage(msg)
                    End If

                    ' -------------------------------------------------------------------
                    ' OS and other controls usually route keys to the window first, and
                    ' if it doesn't process a key by itself, it processes the dialog
                    ' navigational keys (arrows, tab, etc.).
                    ' To match this behaviour we have to process dialog keys ourselves.
                    ' That's done here and below.
                    ' ------------------------------------------------------------------
                    If routeToEditorIfMappedKeyData AndAlso Not Me.IsNavigationalKey(CInt(msg.WParam)) AndAlso Me.ProcessDialogKey(wParam) Then
                        ' Records the code so the WM_CHAR for the same key is dropped. Enter,
                        ' for example, sends 13 on both key down and char.
                        lastProcessedDialogKeyChar = ChrW(CInt(msg.WParam) And &HFFFF)
                        Return True
                    Else
                        ' BR66871 - In order to result in the behaviour demonstrated by edits/combos in standalone 
                        ' scenarios, we'll now call ProcessKeyPreview() prior to allowing the editor to process the 
                        ' keypress.  This allows the grid/combo/datemanager to be the RIGHT parent for the 
                        ' contained embeddable editor prior to processing the keypress.
                        ' e.g, calling ProcessKeyPreview allows the grid to accept f2 or alt+uparrow to put an 
                        ' embeddable editor into edit mode.
                        isProcessed = Me.ProcessKeyPreview(msg)
                        If isProcessed Then
                            Return True
                        End If

                    End If
                End If

                If msg.Msg = EditBoxBase.WM_CHAR Then
                    ' Only one matching character is swallowed, because the marker is cleared
                    ' on both branches.
                    If lastProcessedDialogKeyChar = ChrW(CInt(msg.WParam) And &HFFFF) Then
                        lastProcessedDialogKeyChar = Chr(0)
                        Return True
                    Else
                        lastProcessedDialogKeyChar = Chr(0)

                        ' BR66871 - In order to result in the behaviour demonstrated by edits/combos in standalone 
                        ' scenarios, we'll now call ProcessKeyPreview() prior to allowing the editor to process the 
                        ' keypress.  This allows the grid/combo/datemanager to be the RIGHT parent for the 
                        ' contained embeddable editor prior to processing the keypress.
                        ' e.g, calling ProcessKeyPreview allows the grid to accept f2 or alt+uparrow to put an 
                        ' embeddable editor into edit mode.
                        isProcessed = Me.ProcessKeyPreview(msg)

                        If isProcessed Then
                            Return True
                        End If

                    End If
                End If

                If msg.Msg = EditBoxBase.WM_KEYUP Then
                    lastProcessedDialogKeyChar = Chr(0)
                    isProcessed = Me.ProcessKeyPreview(msg)

                    If isProcessed Then
                        Return True
                    End If
                End If
            End If
        End If

        ' Key downs that were not consumed above go to the owner's OnKeyDownForwarded under
        ' the per-key rules below. In that case the text box never receives them.
        If msg.Msg = EditBoxBase.WM_KEYDOWN Then
            Dim keyData As Keys
            Select Case CInt(msg.WParam)
                Case EditBoxBase.VK_HOME, EditBoxBase.VK_END
                    If Me.IsDroppedDown Then
                        GoTo ProcessDialogKey
                    Else
                        Return MyBase.PreProcessMessage(msg)
                    End If
                Case EditBoxBase.VK_UP, EditBoxBase.VK_DOWN
                    ' Up and Down go to the owner only in single-line mode. A multiline box
                    ' keeps them for moving between lines.
                    If Not Me.Multiline Then
                        GoTo ProcessDialogKey
                    Else
                        Return MyBase.PreProcessMessage(msg)
                    End If
                Case EditBoxBase.VK_TAB
                    Try
                        ' Demand UI permission before calling base.ProcessKeyPreview. If there
                        ' is no such permission, then it will give a security exception
                        ' inside the control's internals and that leaves the OS in a
                        ' bad state. Hence we demand the UIPermission here before attempting
                        ' to process the key, since some of these keys like Enter may
                        ' bring up a modal dialog that will need the UIPermission.
                        Dim permission As New UIPermission(UIPermissionWindow.AllWindows)
                        permission.Demand()
                    Catch ex As System.Security.SecurityException
                        ' If there is no UIPermission then on tab we want to lose focus and that's what 
                        ' the MyBase.PreProcessMessage() call below does.
                        Return MyBase.PreProcessMessage(msg)
                    End Try
                    GoTo ProcessDialogKey
                Case EditBoxBase.VK_RETURN
                    ' On key down, Enter goes to the owner only for a dropped-down combo.
                    ' Enter key up and char are handled separately below.
                    If TypeOf gridControl Is UltraCombo AndAlso CType(gridControl, UltraCombo).IsDroppedDown Then
                        GoTo ProcessDialogKey
                    Else
                        Return MyBase.PreProcessMessage(msg)
                    End If
                Case EditBoxBase.VK_ESCAPE, EditBoxBase.VK_F4
                    GoTo ProcessDialogKey
                Case Else
                    Return MyBase.PreProcessMessage(msg)
            End Select

ProcessDialogKey:
            Select Case CInt(msg.WParam)
                Case EditBoxBase.VK_HOME
                    keyData = CType(Keys.Home, Keys)
                Case EditBoxBase.VK_END
                    keyData = CType(Keys.End, Keys)
                Case EditBoxBase.VK_UP
                    keyData = CType(Keys.Up, Keys)
                Case EditBoxBase.VK_DOWN
                    keyData = CType(Keys.Down, Keys)
                Case EditBoxBase.VK_ESCAPE
                    keyData = CType(Keys.Escape, Keys)
                Case EditBoxBase.VK_F4
                    keyData = CType(Keys.F4, Keys)
                Case EditBoxBase.VK_TAB
                    keyData = CType(Keys.Tab, Keys)
                Case EditBoxBase.VK_RETURN
                    keyData = CType(Keys.Enter, Keys)
                Case Else
                    Return MyBase.PreProcessMessage(msg)
            End Select

            ' Held modifiers are added, so Shift+Tab reaches the owner as Keys.Tab Or
            ' Keys.Shift.
            keyData = keyData Or Control.ModifierKeys
            Dim event1 As New KeyEventArgs(keyData)

            gridControl.OnKeyDownForwarded(event1)

            Return True

        ElseIf msg.Msg = EditBoxBase.WM_KEYUP Then
            If CInt(msg.WParam) = EditBoxBase.VK_RETURN Then
                ' Enter goes to the owner unless the box is multiline and accepts Return. In
                ' that case Enter inserts a line break in the text.
                If Not Me.Multiline OrElse Not MyBase.AcceptsReturn Then
                    Dim keyData As Keys = CType(Keys.Enter, Keys)
                    keyData = keyData Or Control.ModifierKeys
                    Dim event1 As New KeyEventArgs(keyData)

                    gridControl.OnKeyUpForwarded(event1)

                    Return True
                End If
            End If
        ElseIf msg.Msg = EditBoxBase.WM_CHAR Then
            If CInt(msg.WParam) = EditBoxBase.VK_RETURN Then
                If Not Me.Multiline OrElse Not MyBase.AcceptsReturn Then
                    Dim event2 As New KeyPressEventArgs(ControlChars.Cr)
                    gridControl.OnKeyPressForwarded(event2)

                    Return True
                End If
            End If
        End If

        Return MyBase.PreProcessMessage(msg)
    End Function ' PreProcessMessageHelper

#End Region ' PreProcessMessageHelper

#Region "IsInputKey"

    ' Arrow keys and F4 are treated as input keys.
    Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
        ' Returning True makes these keys reach OnKeyDown instead of being taken by the form
        ' as dialog keys.
        If keyData = Keys.Up Then Return True
        If keyData = Keys.Down Then Return True
        ' Enable keeping focus in combos with arrow keys
        If keyData = Keys.Left OrElse keyData = CType(65573, Keys) Then Return True
        If keyData = Keys.Right OrElse keyData = CType(65573, Keys) Then Return True
        ' Allow editing of combo boxes with the keyboard.
        If keyData = Keys.F4 Then Return True

        Return MyBase.IsInputKey(keyData)
    End Function

#End Region ' IsInputKey

End Class

#End Region ' EditBoxBase
