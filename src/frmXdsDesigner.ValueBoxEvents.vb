' Forwards the events of the property value boxes _txtPropValue_0 to _txtPropValue_17 to shared
' txtPropValueTo routines, each call carrying the box number, and handles the File and Insert menu
' commands of the form. A slot-based countdown defers UI actions. SetTimeout arms a slot of
' mintTimeout with a tick count and an optional property index, tmrTimeouting_Tick lowers the
' armed slots by one per tick, and a slot that runs out goes to RunTimeoutedAction, which picks
' the action by slot number. ClearTimeout disarms a slot early, and the timer is switched off once
' no slot remains counting. Menu handlers hide the fast menus before creating, inserting or
' opening anything.
Option Strict Off
Option Explicit On

Imports sellaVan.quavarelEditor

Partial Friend Class frmXdsDesigner
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Box 14 forwards its Leave, MouseMove and TextChanged events here. The literal 14 is the only
    ''' thing that tells the shared routine which row fired, so it must match the control named in
    ''' Handles.
    ''' </summary>
    Private Sub _txtPropValue_14_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtPropValue_14.Leave
        txtPropValueToLeave(eventSender, eventArgs, 14)
    End Sub
    ''' <summary>
    ''' MouseMove passes its MouseEventArgs on unchanged, so the shared routine gets the pointer
    ''' position in box 14's own coordinates together with the row number.
    ''' </summary>
    Private Sub _txtPropValue_14_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_14.MouseMove
        txtPropValueToMouseMove(eventSender, eventArgs, 14)
    End Sub
    ''' <summary>
    ''' TextChanged is raised for any change of Text, including changes made in code, so the shared
    ''' routine runs for programmatic updates of box 14 as well as for typing.
    ''' </summary>
    Private Sub _txtPropValue_14_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtPropValue_14.TextChanged
        txtPropValueToTextChanged(eventSender, eventArgs, 14)
    End Sub

    ''' <summary>
    ''' Box 15 is wired for the full focus and keyboard set: Enter, KeyDown, KeyUp, Leave, MouseMove
    ''' and TextChanged, each sending 15.
    ''' </summary>
    Private Sub _txtPropValue_15_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtPropValue_15.Enter
        txtPropValueToEnter(eventSender, eventArgs, 15)
    End Sub
    ''' <summary>
    ''' KeyEventArgs is a reference type, so anything the shared routine sets on it, for example
    ''' Handled, reaches box 15 itself.
    ''' </summary>
    Private Sub _txtPropValue_15_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_15.KeyDown
        txtPropValueToKeyDown(eventSender, eventArgs, 15)
    End Sub
    ''' <summary>
    ''' KeyUp arrives after the keystroke's KeyDown and KeyPress, so the shared routine sees the
    ''' text already updated by that key.
    ''' </summary>
    Private Sub _txtPropValue_15_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_15.KeyUp
        txtPropValueToKeyUp(eventSender, eventArgs, 15)
    End Sub
    ''' <summary>
    ''' Leave is raised when focus moves off box 15 to another control.
    ''' </summary>
    Private Sub _txtPropValue_15_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtPropValue_15.Leave
        txtPropValueToLeave(eventSender, eventArgs, 15)
    End Sub
    Private Sub _txtPropValue_15_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_15.MouseMove
        txtPropValueToMouseMove(eventSender, eventArgs, 15)
    End Sub
    Private Sub _txtPropValue_15_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtPropValue_15.TextChanged
        txtPropValueToTextChanged(eventSender, eventArgs, 15)
    End Sub

    ''' <summary>
    ''' Box 16 repeats the same six forwards. To wire another box, copy such a block and change both
    ''' the control name in Handles and the number passed on.
    ''' </summary>
    Private Sub _txtPropValue_16_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtPropValue_16.Enter
        txtPropValueToEnter(eventSender, eventArgs, 16)
    End Sub
    Private Sub _txtPropValue_16_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_16.KeyDown
        txtPropValueToKeyDown(eventSender, eventArgs, 16)
    End Sub
    Private Sub _txtPropValue_16_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_16.KeyUp
        txtPropValueToKeyUp(eventSender, eventArgs, 16)
    End Sub
    Private Sub _txtPropValue_16_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtPropValue_16.Leave
        txtPropValueToLeave(eventSender, eventArgs, 16)
    End Sub
    Private Sub _txtPropValue_16_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_16.MouseMove
        txtPropValueToMouseMove(eventSender, eventArgs, 16)
    End Sub
    Private Sub _txtPropValue_16_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtPropValue_16.TextChanged
        txtPropValueToTextChanged(eventSender, eventArgs, 16)
    End Sub

    ''' <summary>
    ''' Box 17 follows the same pattern with 17 and is the highest numbered box wired in this group.
    ''' </summary>
    Private Sub _txtPropValue_17_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtPropValue_17.Enter
        txtPropValueToEnter(eventSender, eventArgs, 17)
    End Sub
    Private Sub _txtPropValue_17_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_17.KeyDown
        txtPropValueToKeyDown(eventSender, eventArgs, 17)
    End Sub
    Private Sub _txtPropValue_17_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_17.KeyUp
        txtPropValueToKeyUp(eventSender, eventArgs, 17)
    End Sub
    Private Sub _txtPropValue_17_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtPropValue_17.Leave
        txtPropValueToLeave(eventSender, eventArgs, 17)
    End Sub
    Private Sub _txtPropValue_17_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_17.MouseMove
        txtPropValueToMouseMove(eventSender, eventArgs, 17)
    End Sub
    Private Sub _txtPropValue_17_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtPropValue_17.TextChanged
        txtPropValueToTextChanged(eventSender, eventArgs, 17)
    End Sub

    ''' <summary>
    ''' From here each box from 0 to 17 gets MouseDown, MouseUp, Click and KeyPress forwards,
    ''' grouped per box in that order, each passing the box's own number.
    ''' </summary>
    Private Sub _txtPropValue_0_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_0.MouseDown
        txtPropValueToMouseDown(eventSender, eventArgs, 0)
    End Sub
    Private Sub _txtPropValue_0_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_0.MouseUp
        txtPropValueToMouseUp(eventSender, eventArgs, 0)
    End Sub
    Private Sub _txtPropValue_0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_0.Click
        txtPropValueToClick(eventSender, eventArgs, 0)
    End Sub
    ''' <summary>
    ''' KeyPress supplies the typed character in KeyChar. The argument object is the one the control
    ''' uses, so a Handled flag set by the shared routine keeps the character out of box 0.
    ''' </summary>
    Private Sub _txtPropValue_0_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtPropValue_0.KeyPress
        txtPropValueToKeyPress(eventSender, eventArgs, 0)
    End Sub
    ''' <summary>
    ''' Box 1 and the boxes after it repeat box 0's four forwards with their own number.
    ''' </summary>
    Private Sub _txtPropValue_1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_1.MouseDown
        txtPropValueToMouseDown(eventSender, eventArgs, 1)
    End Sub
    Private Sub _txtPropValue_1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_1.MouseUp
        txtPropValueToMouseUp(eventSender, eventArgs, 1)
    End Sub
    Private Sub _txtPropValue_1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_1.Click
        txtPropValueToClick(eventSender, eventArgs, 1)
    End Sub
    Private Sub _txtPropValue_1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtPropValue_1.KeyPress
        txtPropValueToKeyPress(eventSender, eventArgs, 1)
    End Sub
    Private Sub _txtPropValue_2_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_2.MouseDown
        txtPropValueToMouseDown(eventSender, eventArgs, 2)
    End Sub
    Private Sub _txtPropValue_2_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_2.MouseUp
        txtPropValueToMouseUp(eventSender, eventArgs, 2)
    End Sub
    Private Sub _txtPropValue_2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_2.Click
        txtPropValueToClick(eventSender, eventArgs, 2)
    End Sub
    Private Sub _txtPropValue_2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtPropValue_2.KeyPress
        txtPropValueToKeyPress(eventSender, eventArgs, 2)
    End Sub
    Private Sub _txtPropValue_3_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_3.MouseDown
        txtPropValueToMouseDown(eventSender, eventArgs, 3)
    End Sub
    Private Sub _txtPropValue_3_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_3.MouseUp
        txtPropValueToMouseUp(eventSender, eventArgs, 3)
    End Sub
    Private Sub _txtPropValue_3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_3.Click
        txtPropValueToClick(eventSender, eventArgs, 3)
    End Sub
    Private Sub _txtPropValue_3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtPropValue_3.KeyPress
        txtPropValueToKeyPress(eventSender, eventArgs, 3)
    End Sub
    Private Sub _txtPropValue_4_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_4.MouseDown
        txtPropValueToMouseDown(eventSender, eventArgs, 4)
    End Sub
    Private Sub _txtPropValue_4_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_4.MouseUp
        txtPropValueToMouseUp(eventSender, eventArgs, 4)
    End Sub
    Private Sub _txtPropValue_4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_4.Click
        txtPropValueToClick(eventSender, eventArgs, 4)
    End Sub
    Private Sub _txtPropValue_4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtPropValue_4.KeyPress
        txtPropValueToKeyPress(eventSender, eventArgs, 4)
    End Sub
    Private Sub _txtPropValue_5_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_5.MouseDown
        txtPropValueToMouseDown(eventSender, eventArgs, 5)
    End Sub
    Private Sub _txtPropValue_5_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_5.MouseUp
        txtPropValueToMouseUp(eventSender, eventArgs, 5)
    End Sub
    Private Sub _txtPropValue_5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_5.Click
        txtPropValueToClick(eventSender, eventArgs, 5)
    End Sub
    Private Sub _txtPropValue_5_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtPropValue_5.KeyPress
        txtPropValueToKeyPress(eventSender, eventArgs, 5)
    End Sub
    Private Sub _txtPropValue_6_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_6.MouseDown
        txtPropValueToMouseDown(eventSender, eventArgs, 6)
    End Sub
    Private Sub _txtPropValue_6_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_6.MouseUp
        txtPropValueToMouseUp(eventSender, eventArgs, 6)
    End Sub
    Private Sub _txtPropValue_6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_6.Click
        txtPropValueToClick(eventSender, eventArgs, 6)
    End Sub
    Private Sub _txtPropValue_6_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtPropValue_6.KeyPress
        txtPropValueToKeyPress(eventSender, eventArgs, 6)
    End Sub
    Private Sub _txtPropValue_7_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_7.MouseDown
        txtPropValueToMouseDown(eventSender, eventArgs, 7)
    End Sub
    Private Sub _txtPropValue_7_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_7.MouseUp
        txtPropValueToMouseUp(eventSender, eventArgs, 7)
    End Sub
    Private Sub _txtPropValue_7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_7.Click
        txtPropValueToClick(eventSender, eventArgs, 7)
    End Sub
    Private Sub _txtPropValue_7_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtPropValue_7.KeyPress
        txtPropValueToKeyPress(eventSender, eventArgs, 7)
    End Sub
    Private Sub _txtPropValue_8_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_8.MouseDown
        txtPropValueToMouseDown(eventSender, eventArgs, 8)
    End Sub
    Private Sub _txtPropValue_8_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_8.MouseUp
        txtPropValueToMouseUp(eventSender, eventArgs, 8)
    End Sub
    Private Sub _txtPropValue_8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_8.Click
        txtPropValueToClick(eventSender, eventArgs, 8)
    End Sub
    Private Sub _txtPropValue_8_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtPropValue_8.KeyPress
        txtPropValueToKeyPress(eventSender, eventArgs, 8)
    End Sub
    Private Sub _txtPropValue_9_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_9.MouseDown
        txtPropValueToMouseDown(eventSender, eventArgs, 9)
    End Sub
    Private Sub _txtPropValue_9_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_9.MouseUp
        txtPropValueToMouseUp(eventSender, eventArgs, 9)
    End Sub
    Private Sub _txtPropValue_9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_9.Click
        txtPropValueToClick(eventSender, eventArgs, 9)
    End Sub
    Private Sub _txtPropValue_9_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtPropValue_9.KeyPress
        txtPropValueToKeyPress(eventSender, eventArgs, 9)
    End Sub
    ''' <summary>
    ''' From box 10 on, the control names carry two digits, but the value passed is still the plain
    ''' number, so box 10 sends 10.
    ''' </summary>
    Private Sub _txtPropValue_10_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_10.MouseDown
        txtPropValueToMouseDown(eventSender, eventArgs, 10)
    End Sub
    Private Sub _txtPropValue_10_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_10.MouseUp
        txtPropValueToMouseUp(eventSender, eventArgs, 10)
    End Sub
    Private Sub _txtPropValue_10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_10.Click
        txtPropValueToClick(eventSender, eventArgs, 10)
    End Sub
    Private Sub _txtPropValue_10_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtPropValue_10.KeyPress
        txtPropValueToKeyPress(eventSender, eventArgs, 10)
    End Sub
    Private Sub _txtPropValue_11_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_11.MouseDown
        txtPropValueToMouseDown(eventSender, eventArgs, 11)
    End Sub
    Private Sub _txtPropValue_11_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_11.MouseUp
        txtPropValueToMouseUp(eventSender, eventArgs, 11)
    End Sub
    Private Sub _txtPropValue_11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_11.Click
        txtPropValueToClick(eventSender, eventArgs, 11)
    End Sub
    Private Sub _txtPropValue_11_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtPropValue_11.KeyPress
        txtPropValueToKeyPress(eventSender, eventArgs, 11)
    End Sub
    Private Sub _txtPropValue_12_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_12.MouseDown
        txtPropValueToMouseDown(eventSender, eventArgs, 12)
    End Sub
    Private Sub _txtPropValue_12_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_12.MouseUp
        txtPropValueToMouseUp(eventSender, eventArgs, 12)
    End Sub
    Private Sub _txtPropValue_12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_12.Click
        txtPropValueToClick(eventSender, eventArgs, 12)
    End Sub
    Private Sub _txtPropValue_12_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtPropValue_12.KeyPress
        txtPropValueToKeyPress(eventSender, eventArgs, 12)
    End Sub
    Private Sub _txtPropValue_13_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_13.MouseDown
        txtPropValueToMouseDown(eventSender, eventArgs, 13)
    End Sub
    Private Sub _txtPropValue_13_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_13.MouseUp
        txtPropValueToMouseUp(eventSender, eventArgs, 13)
    End Sub
    Private Sub _txtPropValue_13_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_13.Click
        txtPropValueToClick(eventSender, eventArgs, 13)
    End Sub
    Private Sub _txtPropValue_13_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtPropValue_13.KeyPress
        txtPropValueToKeyPress(eventSender, eventArgs, 13)
    End Sub
    ''' <summary>
    ''' Box 14's mouse, Click and KeyPress forwards sit here, apart from its Leave, MouseMove and
    ''' TextChanged forwards earlier in this class. Both groups pass 14.
    ''' </summary>
    Private Sub _txtPropValue_14_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_14.MouseDown
        txtPropValueToMouseDown(eventSender, eventArgs, 14)
    End Sub
    Private Sub _txtPropValue_14_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_14.MouseUp
        txtPropValueToMouseUp(eventSender, eventArgs, 14)
    End Sub
    Private Sub _txtPropValue_14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_14.Click
        txtPropValueToClick(eventSender, eventArgs, 14)
    End Sub
    Private Sub _txtPropValue_14_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtPropValue_14.KeyPress
        txtPropValueToKeyPress(eventSender, eventArgs, 14)
    End Sub
    ''' <summary>
    ''' Box 15 likewise has its other six forwards in the earlier group. Keep both groups in step
    ''' when renumbering boxes.
    ''' </summary>
    Private Sub _txtPropValue_15_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_15.MouseDown
        txtPropValueToMouseDown(eventSender, eventArgs, 15)
    End Sub
    Private Sub _txtPropValue_15_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_15.MouseUp
        txtPropValueToMouseUp(eventSender, eventArgs, 15)
    End Sub
    Private Sub _txtPropValue_15_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_15.Click
        txtPropValueToClick(eventSender, eventArgs, 15)
    End Sub
    Private Sub _txtPropValue_15_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtPropValue_15.KeyPress
        txtPropValueToKeyPress(eventSender, eventArgs, 15)
    End Sub
    Private Sub _txtPropValue_16_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_16.MouseDown
        txtPropValueToMouseDown(eventSender, eventArgs, 16)
    End Sub
    Private Sub _txtPropValue_16_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_16.MouseUp
        txtPropValueToMouseUp(eventSender, eventArgs, 16)
    End Sub
    Private Sub _txtPropValue_16_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_16.Click
        txtPropValueToClick(eventSender, eventArgs, 16)
    End Sub
    Private Sub _txtPropValue_16_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtPropValue_16.KeyPress
        txtPropValueToKeyPress(eventSender, eventArgs, 16)
    End Sub
    ''' <summary>
    ''' Box 17 ends the list. A box added beyond it needs its own forwards in both groups.
    ''' </summary>
    Private Sub _txtPropValue_17_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_17.MouseDown
        txtPropValueToMouseDown(eventSender, eventArgs, 17)
    End Sub
    Private Sub _txtPropValue_17_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_17.MouseUp
        txtPropValueToMouseUp(eventSender, eventArgs, 17)
    End Sub
    Private Sub _txtPropValue_17_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_17.Click
        txtPropValueToClick(eventSender, eventArgs, 17)
    End Sub
    Private Sub _txtPropValue_17_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtPropValue_17.KeyPress
        txtPropValueToKeyPress(eventSender, eventArgs, 17)
    End Sub

    ''' <summary>
    ''' Arms countdown slot intIndex with intInterval ticks of tmrTimeouting and records
    ''' intPropIndex, which defaults to -1, for the action the slot later runs. Calling it again for
    ''' an armed slot restarts the count and replaces the stored index. An interval of 0 fires on
    ''' the next tick, and an interval of N fires on tick N + 1, because a slot runs out only when
    ''' it drops below 0. A negative interval leaves the slot disarmed, since only slots above -1
    ''' are counted.
    ''' </summary>
    Private Sub SetTimeout(ByVal intIndex As Short,
                           ByVal intInterval As Short,
                  Optional ByVal intPropIndex As Short = -1)
        ' intIndex must lie within the bounds of mintTimeout. The stored value is a count of timer
        ' ticks, not milliseconds.
        mintTimeout(intIndex) = intInterval
        ' Actions 2, 3 and 5 in RunTimeoutedAction read their target box back from this array.
        ' Arming those slots without a property index hands -1 to ServeInputMissing and
        ' TxtPropValue.
        mintPrpIndx(intIndex) = intPropIndex
        ' Enabled is set only when the timer is off. An already running timer is left as it is,
        ' and other armed slots go on counting undisturbed.
        If tmrTimeouting.Enabled = False Then
            tmrTimeouting.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Disarms slot intIndex by writing -1, then scans all slots and switches tmrTimeouting off
    ''' only when none is still above -1. For example, with mintTimeout holding 3, -1, 0, clearing
    ''' slot 0 leaves slot 2 armed at 0, so the scan exits early and the timer keeps running. The
    ''' argument is ByRef but is not changed.
    ''' </summary>
    Private Sub ClearTimeout(ByRef intIndex As Short)

        Dim intArrIdx As Short

        'Clear timeout of current element
        mintTimeout(intIndex) = -1
        'Check if all timeouts are cleared or not
        For intArrIdx = 0 To UBound(mintTimeout)
            ' A slot at 0 still counts as armed, because it has one tick left before it fires.
            If mintTimeout(intArrIdx) > -1 Then
                'All timeout are not cleared, so keep on counting
                Exit Sub
            End If
        Next
        'Disable timer
        tmrTimeouting.Enabled = False

    End Sub
    ''' <summary>
    ''' Runs on each timer tick. The loop lowers each slot above -1 by one, hands a slot that drops
    ''' to -1 to RunTimeoutedAction, and stops the timer when no slot is left counting. Trace for
    ''' slot 2 armed with 1: on the first tick it goes from 1 to 0, the flag is set and the timer
    ''' stays on. On the second tick it goes from 0 to -1, action 2 runs, and the timer stops if no
    ''' other slot is still counting.
    ''' </summary>
    Private Sub tmrTimeouting_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTimeouting.Tick

        Dim intArrIdx As Short
        Dim blnHaveTimeouts As Boolean

        'Check for timeout
        blnHaveTimeouts = False
        ' Slots are visited in index order, so when several run out on the same tick, their
        ' actions run lowest slot first.
        For intArrIdx = 0 To UBound(mintTimeout)
            If mintTimeout(intArrIdx) > -1 Then
                mintTimeout(intArrIdx) = mintTimeout(intArrIdx) - 1
                ' Reaching -1 both fires the action and leaves the slot disarmed, so the slot does
                ' not fire again unless SetTimeout arms it anew.
                If mintTimeout(intArrIdx) <= -1 Then
                    'Initiate action after timeout (already counted to 0)
                    RunTimeoutedAction(intArrIdx)
                Else
                    ' Only slots still counting after this tick set the flag. A slot that just
                    ' fired does not, so the tick that fires the last pending slot also stops the
                    ' timer.
                    blnHaveTimeouts = True
                End If
            End If
        Next
        ' When the flag stayed False, no slot is left counting, so the timer stops instead of
        ' ticking with nothing to do.
        If blnHaveTimeouts = False Then
            tmrTimeouting.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Performs the deferred action of a countdown slot. The slot number itself selects the case,
    ''' and slots 2, 3 and 5 take their target box from mintPrpIndx at the same slot. Slot numbers
    ''' with no matching case do nothing.
    ''' </summary>
    Private Sub RunTimeoutedAction(ByRef intIndex As Short)

        Select Case intIndex
            ' Slot 0 hides the quick offer list once its delay has passed.
            Case 0
                lstQuickOffer.Visible = False
            ' Slot 1 hides all fast menus, passing False as the menu handlers in this form do.
            Case 1
                HideAllFastMenus(False)
            ' Slot 2 reports the missing input for the recorded box, then tries to put focus back
            ' on it.
            Case 2
                ServeInputMissing(mintPrpIndx(intIndex))
                ' From here to the end of this call, runtime errors are skipped. A failing Focus
                ' therefore does not prevent the mintNewPropIdx check below. The handler lasts
                ' only for the rest of this invocation.
                On Error Resume Next
                TxtPropValue(mintPrpIndx(intIndex)).Focus()
                ' A negative mintNewPropIdx also hides the quick offer list. Otherwise the list
                ' keeps its current visibility.
                If mintNewPropIdx < 0 Then
                    lstQuickOffer.Visible = False
                End If
            ' Slot 3 reports the missing input and then makes the recorded box editable again by
            ' clearing ReadOnly.
            Case 3
                ServeInputMissing(mintPrpIndx(intIndex))
                TxtPropValue(mintPrpIndx(intIndex)).ReadOnly = False
            ' Slot 4 acts only while mblnLoading is True: it empties both find boxes and then sets
            ' LoadingStatus to False. When not loading, it does nothing.
            Case 4
                If mblnLoading = True Then
                    txtFndPropName.Text = ""
                    txtFndValue.Text = ""
                    LoadingStatus = False
                End If
            ' Slot 5 puts the caret after the last character of the recorded box with nothing
            ' selected. For the text abc, SelectionStart becomes 3 and SelectionLength 0.
            Case 5
                TxtPropValue(mintPrpIndx(intIndex)).SelectionStart = Len(TxtPropValue(mintPrpIndx(intIndex)).Text)
                TxtPropValue(mintPrpIndx(intIndex)).SelectionLength = 0
            ' Slot 6 calls ChangeDefPageContent with 0.
            Case 6
                ChangeDefPageContent(0)
            Case 7
                ' Slot 7 does nothing when WinListsDisplayPanel is 0. Otherwise its sign picks the
                ' first argument, so 2 passes True and -1 passes False, while the other two
                ' arguments are True either way.
                If WinListsDisplayPanel <> 0 Then
                    ShowDefinitions(WinListsDisplayPanel > 0, True, True)
                End If
            Case EnumTimerAction.dsdDestroyDefPage
        End Select

    End Sub

    ''' <summary>
    ''' New set calls SetNewEvent first, then hides the fast menus, then runs EstablishNewSet.
    ''' Unlike the Insert commands, it does not call InteruptPropertyInserting.
    ''' </summary>
    Private Sub mniMainFileNewSet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mniMainFileNewSet.Click

        SetNewEvent()
        HideAllFastMenus(False)
        'Serve defDesigner initiator
        EstablishNewSet()

    End Sub
    ''' <summary>
    ''' New XDS follows the same order and calls AppendNewXDS with an empty name and False.
    ''' </summary>
    Private Sub mniMainFileNewXds_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mniMainFileNewXds.Click

        SetNewEvent()
        HideAllFastMenus(False)
        'Serve defDesigner initiator
        AppendNewXDS("", False)

    End Sub
    ''' <summary>
    ''' Each Insert command runs SetNewEvent, hides the fast menus and calls
    ''' InteruptPropertyInserting before adding its element, so property inserting is interrupted
    ''' before the new tag goes in.
    ''' </summary>
    Private Sub mniMainInsDefGroup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mniMainInsDefGroup.Click

        SetNewEvent()
        HideAllFastMenus(False)
        InteruptPropertyInserting()
        'Insert new DocGroup Entry
        InsertNewTag("DocGroup")

    End Sub
    ''' <summary>
    ''' Inserts a DocumentDef tag, the same tag name the template document command passes.
    ''' </summary>
    Private Sub mniMainInsDefDocument_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mniMainInsDefDocument.Click

        SetNewEvent()
        HideAllFastMenus(False)
        InteruptPropertyInserting()
        'Insert new DocumentDef Entry
        InsertNewTag("DocumentDef")

    End Sub
    ''' <summary>
    ''' Inserts an InterfaceDef tag after the same three preparatory calls.
    ''' </summary>
    Private Sub mniMainInsDefInterface_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mniMainInsDefInterface.Click

        SetNewEvent()
        HideAllFastMenus(False)
        InteruptPropertyInserting()
        'Insert new InterfaceDef Entry
        InsertNewTag("InterfaceDef")

    End Sub
    ''' <summary>
    ''' The service node command calls CreateServiceNode with an empty string instead of
    ''' InsertNewTag.
    ''' </summary>
    Private Sub mniMainInsServiceNd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mniMainInsServiceNd.Click

        SetNewEvent()
        HideAllFastMenus(False)
        InteruptPropertyInserting()
        'Insert new ServiceNd Entry
        CreateServiceNode("")

    End Sub
    ''' <summary>
    ''' The template element command uses the same preparation with the tag name ElementDef.
    ''' </summary>
    Private Sub mniMainInsTempElement_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mniMainInsTempElement.Click

        SetNewEvent()
        HideAllFastMenus(False)
        InteruptPropertyInserting()
        'Insert new ElementDef Entry
        InsertNewTag("ElementDef")

    End Sub
    ''' <summary>
    ''' The template area command uses the same preparation with the tag name AreaDef.
    ''' </summary>
    Private Sub mniMainInsTempArea_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mniMainInsTempArea.Click

        SetNewEvent()
        HideAllFastMenus(False)
        InteruptPropertyInserting()
        'Insert new AreaDef Entry
        InsertNewTag("AreaDef")

    End Sub
    ''' <summary>
    ''' Passes DocumentDef, so it inserts the same tag name as the definition document command.
    ''' </summary>
    Private Sub mniMainInsTempDocument_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mniMainInsTempDocument.Click

        SetNewEvent()
        HideAllFastMenus(False)
        InteruptPropertyInserting()
        'Insert new DocDef Entry
        InsertNewTag("DocumentDef")

    End Sub

    ''' <summary>
    ''' New action makes all three preparatory calls, like the Insert commands, before
    ''' AppendNewAction receives an empty name and False.
    ''' </summary>
    Private Sub mniMainFileNewAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mniMainFileNewAction.Click
        SetNewEvent()
        HideAllFastMenus(False)
        InteruptPropertyInserting()
        AppendNewAction("", False)
    End Sub
    ''' <summary>
    ''' The open commands skip SetNewEvent and InteruptPropertyInserting and only hide the fast
    ''' menus before opening.
    ''' </summary>
    Private Sub mniMainFileOpenWizard_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mniMainFileOpenWizard.Click

        HideAllFastMenus(False)
        'Serve defDesigner initiator
        OpenNewSet()

    End Sub
    ''' <summary>
    ''' Opens a single XDS through OpenSingleXDS with False.
    ''' </summary>
    Private Sub mniMainFileOpenXds_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mniMainFileOpenXds.Click

        HideAllFastMenus(False)
        'Serve defDesigner initiator
        OpenSingleXDS(False)

    End Sub
    ''' <summary>
    ''' Action files open through OpenActionFile with False.
    ''' </summary>
    Private Sub mniMainFileOpenAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mniMainFileOpenAction.Click

        HideAllFastMenus(False)
        OpenActionFile(False)

    End Sub

    ''' <summary>
    ''' Each of the eight numbered open items passes the Text of the mmniMainFileOpenXds entry
    ''' matching its suffix as the name, so the caption shown in the menu is what gets opened. Item
    ''' 00 reads entry 0.
    ''' </summary>
    Private Sub mniMainFileOpenXds00_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mniMainFileOpenXds00.Click

        HideAllFastMenus(False)
        'Serve defDesigner initiator
        OpenSingleXdsByName(mmniMainFileOpenXds(0).Text, False)

    End Sub
    Private Sub mniMainFileOpenXds01_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mniMainFileOpenXds01.Click

        HideAllFastMenus(False)
        'Serve defDesigner initiator
        OpenSingleXdsByName(mmniMainFileOpenXds(1).Text, False)

    End Sub
    Private Sub mniMainFileOpenXds02_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mniMainFileOpenXds02.Click

        HideAllFastMenus(False)
        'Serve defDesigner initiator
        OpenSingleXdsByName(mmniMainFileOpenXds(2).Text, False)

    End Sub
    Private Sub mniMainFileOpenXds03_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mniMainFileOpenXds03.Click

        HideAllFastMenus(False)
        'Serve defDesigner initiator
        OpenSingleXdsByName(mmniMainFileOpenXds(3).Text, False)

    End Sub
    Private Sub mniMainFileOpenXds04_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mniMainFileOpenXds04.Click

        HideAllFastMenus(False)
        'Serve defDesigner initiator
        OpenSingleXdsByName(mmniMainFileOpenXds(4).Text, False)

    End Sub
    Private Sub mniMainFileOpenXds05_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mniMainFileOpenXds05.Click

        HideAllFastMenus(False)
        'Serve defDesigner initiator
        OpenSingleXdsByName(mmniMainFileOpenXds(5).Text, False)

    End Sub
    Private Sub mniMainFileOpenXds06_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mniMainFileOpenXds06.Click

        HideAllFastMenus(False)
        'Serve defDesigner initiator
        OpenSingleXdsByName(mmniMainFileOpenXds(6).Text, False)

    End Sub

    ''' <summary>
    ''' Item 07 reads entry 7, the last of the numbered menu items handled here.
    ''' </summary>
    Private Sub mniMainFileOpenXds07_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mniMainFileOpenXds07.Click

        HideAllFastMenus(False)
        'Serve defDesigner initiator
        OpenSingleXdsByName(mmniMainFileOpenXds(7).Text, False)

    End Sub

    ''' <summary>
    ''' The tool strip item works like the menu items but reads its name from mstmMainOpenXds(0).
    ''' </summary>
    Private Sub tsmMainOpenXds00_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tsmMainOpenXds00.Click

        HideAllFastMenus(False)
        'Serve defDesigner initiator
        OpenSingleXdsByName(mstmMainOpenXds(0).Text, False)

    End Sub


End Class
