' Routes the events of numbered property-name and property-value text boxes to shared routines, so
' the logic for each box lives in one place and is not copied per control. Each small handler is
' bound by a Handles clause to one box's Enter, KeyDown, KeyUp, Leave, MouseMove or TextChanged
' event. It calls the matching txtPropNameTo… or txtPropValueTo… routine with the sender and event
' arguments unchanged, plus the box's number as a literal. That number is the only thing here that
' tells one box from another, so each literal must match the number in the control's field name.
' Handlers here cover name boxes 9 to 17 and value boxes 0 to 14.
Partial Friend Class frmXdsDesigner
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' The Handles clause binds this method because _txtPropName_9 is a WithEvents field. If a
    ''' different TextBox is later assigned to that field, the binding moves to the new instance
    ''' without further code.
    ''' </summary>
    Private Sub _txtPropName_9_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_9.Leave
        ' Passing 9 tells the shared Leave routine which box lost focus. If this literal were
        ' copied from another handler and left unchanged, box 9's focus loss would be handled as
        ' another box's.
        txtPropNameToLeave(sender, e, 9)
    End Sub
    ''' <summary>
    ''' MouseMove fires repeatedly while the pointer moves over the box, so this forward can run
    ''' many times a second, and whatever the shared routine does is repeated at that rate.
    ''' </summary>
    Private Sub _txtPropName_9_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropName_9.MouseMove
        ' The MouseEventArgs coordinates are relative to this box, not to the form, so the shared
        ' routine gets positions local to box 9 along with the index that says which box they
        ' belong to.
        txtPropNameToMouseMove(sender, e, 9)
    End Sub
    ''' <summary>
    ''' TextChanged is raised both for typing and for code that assigns Text. The shared routine is
    ''' therefore reached for box 9 even when the form fills the box itself, not only on user edits.
    ''' </summary>
    Private Sub _txtPropName_9_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_9.TextChanged
        ' Both the sender and the index identify box 9 in this call, so the two must stay
        ' consistent; a mismatch would hand the shared routine one control with another control's
        ' number.
        txtPropNameToTextChanged(sender, e, 9)
    End Sub
    ''' <summary>
    ''' Enter is raised when box 10 becomes the active control, whether by keyboard or by mouse. It
    ''' is the first half of the focus pair whose second half is the Leave handler below.
    ''' </summary>
    Private Sub _txtPropName_10_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_10.Enter
        ' Example: clicking into name box 10 and then tabbing away gives a call here with 10 and
        ' later a call to txtPropNameToLeave with 10. The shared routines therefore see matching
        ' Enter and Leave indexes for the same box.
        txtPropNameToEnter(sender, e, 10)
    End Sub
    ''' <summary>
    ''' KeyDown arrives before a typed character reaches the text. For a keystroke in box 10, this
    ''' call therefore runs before the TextChanged forward and before the KeyUp forward.
    ''' </summary>
    Private Sub _txtPropName_10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_10.KeyDown
        ' KeyEventArgs is a reference type, so if the shared routine sets Handled or
        ' SuppressKeyPress on e, the framework sees the change after this method returns. For that
        ' to work, e itself must be forwarded, not a new object.
        txtPropNameToKeyDown(sender, e, 10)
    End Sub
    ''' <summary>
    ''' KeyUp fires for every released key, including modifiers such as Shift. The shared routine
    ''' can therefore be called for box 10 without any change to its text.
    ''' </summary>
    Private Sub _txtPropName_10_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_10.KeyUp
        ' Holding a key repeats KeyDown but gives a single KeyUp on release, so this call can come
        ' once after several KeyDown calls for box 10.
        txtPropNameToKeyUp(sender, e, 10)
    End Sub
    ''' <summary>
    ''' Leave for box 10 fires when focus moves to another control within the form. It pairs with
    ''' the Enter handler above through the shared index 10.
    ''' </summary>
    Private Sub _txtPropName_10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_10.Leave
        ' The literal 10 here must stay equal to the one in each neighbouring handler for
        ' _txtPropName_10. Nothing in these methods derives the number from the control itself.
        txtPropNameToLeave(sender, e, 10)
    End Sub
    ''' <summary>
    ''' MouseMove reaches this handler only while the pointer is over box 10, or while the box holds
    ''' mouse capture after a button was pressed in it. Calls here stop once the pointer is outside
    ''' and no button is held.
    ''' </summary>
    Private Sub _txtPropName_10_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropName_10.MouseMove
        txtPropNameToMouseMove(sender, e, 10)
    End Sub
    ''' <summary>
    ''' Pasting three characters into box 10 raises one TextChanged, while typing them one by one
    ''' raises three. Each of these calls forwards 10.
    ''' </summary>
    Private Sub _txtPropName_10_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_10.TextChanged
        txtPropNameToTextChanged(sender, e, 10)
    End Sub
    ''' <summary>
    ''' Name box 11 follows the same six-event pattern as box 10. Adding another box means adding
    ''' six such handlers with its own number, because nothing here creates them in a loop.
    ''' </summary>
    Private Sub _txtPropName_11_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_11.Enter
        txtPropNameToEnter(sender, e, 11)
    End Sub
    ''' <summary>
    ''' For a key pressed in box 11, the forwards come in this order: this KeyDown call, then the
    ''' TextChanged call if the key edits the text, then the KeyUp call. All three carry 11.
    ''' </summary>
    Private Sub _txtPropName_11_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_11.KeyDown
        txtPropNameToKeyDown(sender, e, 11)
    End Sub
    Private Sub _txtPropName_11_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_11.KeyUp
        ' Navigation keys such as the arrows move the caret without raising TextChanged. For them,
        ' box 11 produces only the KeyDown and KeyUp forwards.
        txtPropNameToKeyUp(sender, e, 11)
    End Sub
    Private Sub _txtPropName_11_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_11.Leave
        txtPropNameToLeave(sender, e, 11)
    End Sub
    Private Sub _txtPropName_11_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropName_11.MouseMove
        ' Because MouseMove can fire with no button pressed, the shared routine is reached for box
        ' 11 just by hovering, without any click or focus change.
        txtPropNameToMouseMove(sender, e, 11)
    End Sub
    Private Sub _txtPropName_11_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_11.TextChanged
        txtPropNameToTextChanged(sender, e, 11)
    End Sub
    Private Sub _txtPropName_12_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_12.Enter
        ' Name box 12's Enter passes 12 to the same txtPropNameToEnter that every other name box
        ' uses. One change to that routine therefore affects every name box at once.
        txtPropNameToEnter(sender, e, 12)
    End Sub
    Private Sub _txtPropName_12_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_12.KeyDown
        txtPropNameToKeyDown(sender, e, 12)
    End Sub
    Private Sub _txtPropName_12_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_12.KeyUp
        ' The e passed here is the same KeyEventArgs object the box raised, so KeyCode and the
        ' modifier flags the shared routine reads are those of box 12's keystroke.
        txtPropNameToKeyUp(sender, e, 12)
    End Sub
    Private Sub _txtPropName_12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_12.Leave
        txtPropNameToLeave(sender, e, 12)
    End Sub
    Private Sub _txtPropName_12_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropName_12.MouseMove
        ' Only the index differs between this call and the MouseMove forwards of the other name
        ' boxes. Sender and e are passed through untouched.
        txtPropNameToMouseMove(sender, e, 12)
    End Sub
    Private Sub _txtPropName_12_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_12.TextChanged
        txtPropNameToTextChanged(sender, e, 12)
    End Sub
    Private Sub _txtPropName_13_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_13.Enter
        ' Box 13's handlers mirror box 12's, with 13 in place of 12. The method name and the
        ' Handles target must both name _txtPropName_13 for the events to arrive here.
        txtPropNameToEnter(sender, e, 13)
    End Sub
    Private Sub _txtPropName_13_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_13.KeyDown
        txtPropNameToKeyDown(sender, e, 13)
    End Sub
    Private Sub _txtPropName_13_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_13.KeyUp
        txtPropNameToKeyUp(sender, e, 13)
    End Sub
    Private Sub _txtPropName_13_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_13.Leave
        ' If two handlers were bound to the same Leave event, both would run and the shared
        ' routine would be called twice for one focus change. Keeping one Handles clause per event
        ' avoids that.
        txtPropNameToLeave(sender, e, 13)
    End Sub
    Private Sub _txtPropName_13_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropName_13.MouseMove
        txtPropNameToMouseMove(sender, e, 13)
    End Sub
    Private Sub _txtPropName_13_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_13.TextChanged
        ' Setting box 13's Text to the value it already holds does not raise TextChanged, so the
        ' shared routine is not reached in that case.
        txtPropNameToTextChanged(sender, e, 13)
    End Sub
    Private Sub _txtPropName_14_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_14.Enter
        ' Name box 14 enters through the same shared routine. Its index, 14, also appears among
        ' the value handlers, but those calls go to the separate txtPropValueTo… routines.
        txtPropNameToEnter(sender, e, 14)
    End Sub
    Private Sub _txtPropName_14_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_14.KeyDown
        txtPropNameToKeyDown(sender, e, 14)
    End Sub
    Private Sub _txtPropName_14_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_14.KeyUp
        txtPropNameToKeyUp(sender, e, 14)
    End Sub
    Private Sub _txtPropName_14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_14.Leave
        ' Leave for box 14 runs once per loss of focus, however many edits came before it.
        ' TextChanged, by contrast, runs once per edit.
        txtPropNameToLeave(sender, e, 14)
    End Sub
    Private Sub _txtPropName_14_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropName_14.MouseMove
        txtPropNameToMouseMove(sender, e, 14)
    End Sub
    Private Sub _txtPropName_14_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_14.TextChanged
        txtPropNameToTextChanged(sender, e, 14)
    End Sub
    Private Sub _txtPropName_15_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_15.Enter
        ' Name box 15's six handlers pass 15. Renumbering a box means changing the field name, the
        ' Handles clause and this literal together.
        txtPropNameToEnter(sender, e, 15)
    End Sub
    Private Sub _txtPropName_15_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_15.KeyDown
        txtPropNameToKeyDown(sender, e, 15)
    End Sub
    Private Sub _txtPropName_15_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_15.KeyUp
        txtPropNameToKeyUp(sender, e, 15)
    End Sub
    Private Sub _txtPropName_15_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_15.Leave
        txtPropNameToLeave(sender, e, 15)
    End Sub
    Private Sub _txtPropName_15_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropName_15.MouseMove
        ' Mouse movement over box 15 reaches the shared routine with 15. Movement over the form
        ' around the box raises no event here.
        txtPropNameToMouseMove(sender, e, 15)
    End Sub
    Private Sub _txtPropName_15_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_15.TextChanged
        txtPropNameToTextChanged(sender, e, 15)
    End Sub
    Private Sub _txtPropName_16_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_16.Enter
        ' Focus entering box 16 calls the shared Enter routine with 16. A box that is disabled or
        ' not visible cannot receive focus, so it produces no call here.
        txtPropNameToEnter(sender, e, 16)
    End Sub
    Private Sub _txtPropName_16_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_16.KeyDown
        txtPropNameToKeyDown(sender, e, 16)
    End Sub
    Private Sub _txtPropName_16_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_16.KeyUp
        ' KeyUp for box 16 completes the keystroke sequence started by the KeyDown forward above
        ' it.
        txtPropNameToKeyUp(sender, e, 16)
    End Sub
    Private Sub _txtPropName_16_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_16.Leave
        txtPropNameToLeave(sender, e, 16)
    End Sub
    Private Sub _txtPropName_16_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropName_16.MouseMove
        txtPropNameToMouseMove(sender, e, 16)
    End Sub
    Private Sub _txtPropName_16_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_16.TextChanged
        txtPropNameToTextChanged(sender, e, 16)
    End Sub
    Private Sub _txtPropName_17_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_17.Enter
        ' Name box 17 has the highest name index handled here. Its handlers follow the same
        ' forwarding pattern with 17.
        txtPropNameToEnter(sender, e, 17)
    End Sub
    Private Sub _txtPropName_17_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_17.KeyDown
        txtPropNameToKeyDown(sender, e, 17)
    End Sub
    Private Sub _txtPropName_17_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_17.KeyUp
        txtPropNameToKeyUp(sender, e, 17)
    End Sub
    Private Sub _txtPropName_17_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_17.Leave
        ' Leave on box 17 is forwarded like the others. A handler added for a further box would
        ' copy this shape with its own number.
        txtPropNameToLeave(sender, e, 17)
    End Sub
    Private Sub _txtPropName_17_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropName_17.MouseMove
        txtPropNameToMouseMove(sender, e, 17)
    End Sub
    Private Sub _txtPropName_17_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropName_17.TextChanged
        ' TextChanged for box 17 is the last name handler in this part of the class. After it, the
        ' value boxes use the txtPropValueTo… routines.
        txtPropNameToTextChanged(sender, e, 17)
    End Sub
    ''' <summary>
    ''' Value boxes here start at index 0 and run through 14, while the name handlers pass 9 to 17.
    ''' The two sets of numbers therefore overlap only from 9 to 14.
    ''' </summary>
    Private Sub _txtPropValue_0_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_0.Enter
        ' Enter on value box 0 goes to txtPropValueToEnter, which is a different routine from
        ' txtPropNameToEnter. The same number sent to both routines still reaches different code.
        txtPropValueToEnter(sender, e, 0)
    End Sub
    Private Sub _txtPropValue_0_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_0.KeyDown
        ' As with the name boxes, e is forwarded as the same KeyEventArgs object, so any key
        ' suppression decided in txtPropValueToKeyDown takes effect on value box 0.
        txtPropValueToKeyDown(sender, e, 0)
    End Sub
    Private Sub _txtPropValue_0_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_0.KeyUp
        txtPropValueToKeyUp(sender, e, 0)
    End Sub
    Private Sub _txtPropValue_0_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_0.Leave
        ' Leave runs once when focus moves away, so for value box 0 it is the single call that
        ' follows a run of TextChanged calls.
        txtPropValueToLeave(sender, e, 0)
    End Sub
    Private Sub _txtPropValue_0_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_0.MouseMove
        txtPropValueToMouseMove(sender, e, 0)
    End Sub
    Private Sub _txtPropValue_0_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_0.TextChanged
        ' Example: typing "12" into value box 0 gives two calls here, the first while the box
        ' holds "1" and the second once it holds "12". Both carry index 0.
        txtPropValueToTextChanged(sender, e, 0)
    End Sub
    ''' <summary>
    ''' Value box 1 repeats the pattern with index 1. The sender is the _txtPropValue_1 control
    ''' because the Handles clause names that field.
    ''' </summary>
    Private Sub _txtPropValue_1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_1.Enter
        txtPropValueToEnter(sender, e, 1)
    End Sub
    Private Sub _txtPropValue_1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_1.KeyDown
        txtPropValueToKeyDown(sender, e, 1)
    End Sub
    Private Sub _txtPropValue_1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_1.KeyUp
        ' KeyUp on value box 1 is forwarded for every key, including ones that change nothing, so
        ' the shared routine must tolerate calls where the text is unchanged.
        txtPropValueToKeyUp(sender, e, 1)
    End Sub
    Private Sub _txtPropValue_1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_1.Leave
        txtPropValueToLeave(sender, e, 1)
    End Sub
    Private Sub _txtPropValue_1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_1.MouseMove
        txtPropValueToMouseMove(sender, e, 1)
    End Sub
    Private Sub _txtPropValue_1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_1.TextChanged
        txtPropValueToTextChanged(sender, e, 1)
    End Sub
    Private Sub _txtPropValue_2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_2.Enter
        ' Value box 2 forwards Enter with 2. Each value box from here on differs from the previous
        ' one only by that literal.
        txtPropValueToEnter(sender, e, 2)
    End Sub
    Private Sub _txtPropValue_2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_2.KeyDown
        txtPropValueToKeyDown(sender, e, 2)
    End Sub
    Private Sub _txtPropValue_2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_2.KeyUp
        txtPropValueToKeyUp(sender, e, 2)
    End Sub
    Private Sub _txtPropValue_2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_2.Leave
        txtPropValueToLeave(sender, e, 2)
    End Sub
    Private Sub _txtPropValue_2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_2.MouseMove
        txtPropValueToMouseMove(sender, e, 2)
    End Sub
    Private Sub _txtPropValue_2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_2.TextChanged
        ' A programmatic assignment to value box 2's Text reaches this forward as well, with the
        ' same index as a user edit.
        txtPropValueToTextChanged(sender, e, 2)
    End Sub
    Private Sub _txtPropValue_3_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_3.Enter
        txtPropValueToEnter(sender, e, 3)
    End Sub
    Private Sub _txtPropValue_3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_3.KeyDown
        txtPropValueToKeyDown(sender, e, 3)
    End Sub
    Private Sub _txtPropValue_3_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_3.KeyUp
        txtPropValueToKeyUp(sender, e, 3)
    End Sub
    Private Sub _txtPropValue_3_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_3.Leave
        txtPropValueToLeave(sender, e, 3)
    End Sub
    Private Sub _txtPropValue_3_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_3.MouseMove
        ' MouseMove on value box 3 carries coordinates relative to that box, paired with index 3.
        txtPropValueToMouseMove(sender, e, 3)
    End Sub
    Private Sub _txtPropValue_3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_3.TextChanged
        txtPropValueToTextChanged(sender, e, 3)
    End Sub
    Private Sub _txtPropValue_4_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_4.Enter
        txtPropValueToEnter(sender, e, 4)
    End Sub
    Private Sub _txtPropValue_4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_4.KeyDown
        txtPropValueToKeyDown(sender, e, 4)
    End Sub
    Private Sub _txtPropValue_4_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_4.KeyUp
        txtPropValueToKeyUp(sender, e, 4)
    End Sub
    Private Sub _txtPropValue_4_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_4.Leave
        txtPropValueToLeave(sender, e, 4)
    End Sub
    Private Sub _txtPropValue_4_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_4.MouseMove
        txtPropValueToMouseMove(sender, e, 4)
    End Sub
    Private Sub _txtPropValue_4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_4.TextChanged
        ' Each change to value box 4's text produces one call here with 4, whether it came from
        ' typing, pasting or code.
        txtPropValueToTextChanged(sender, e, 4)
    End Sub
    Private Sub _txtPropValue_5_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_5.Enter
        txtPropValueToEnter(sender, e, 5)
    End Sub
    Private Sub _txtPropValue_5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_5.KeyDown
        txtPropValueToKeyDown(sender, e, 5)
    End Sub
    Private Sub _txtPropValue_5_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_5.KeyUp
        txtPropValueToKeyUp(sender, e, 5)
    End Sub
    Private Sub _txtPropValue_5_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_5.Leave
        txtPropValueToLeave(sender, e, 5)
    End Sub
    Private Sub _txtPropValue_5_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_5.MouseMove
        txtPropValueToMouseMove(sender, e, 5)
    End Sub
    Private Sub _txtPropValue_5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_5.TextChanged
        txtPropValueToTextChanged(sender, e, 5)
    End Sub
    Private Sub _txtPropValue_6_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_6.Enter
        ' Value box 6's Enter forward passes 6. Index 6 is never passed by any name handler here,
        ' so only the value routines see it.
        txtPropValueToEnter(sender, e, 6)
    End Sub
    Private Sub _txtPropValue_6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_6.KeyDown
        txtPropValueToKeyDown(sender, e, 6)
    End Sub
    Private Sub _txtPropValue_6_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_6.KeyUp
        txtPropValueToKeyUp(sender, e, 6)
    End Sub
    Private Sub _txtPropValue_6_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_6.Leave
        txtPropValueToLeave(sender, e, 6)
    End Sub
    Private Sub _txtPropValue_6_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_6.MouseMove
        txtPropValueToMouseMove(sender, e, 6)
    End Sub
    Private Sub _txtPropValue_6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_6.TextChanged
        txtPropValueToTextChanged(sender, e, 6)
    End Sub
    Private Sub _txtPropValue_7_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_7.Enter
        txtPropValueToEnter(sender, e, 7)
    End Sub
    Private Sub _txtPropValue_7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_7.KeyDown
        txtPropValueToKeyDown(sender, e, 7)
    End Sub
    Private Sub _txtPropValue_7_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_7.KeyUp
        txtPropValueToKeyUp(sender, e, 7)
    End Sub
    Private Sub _txtPropValue_7_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_7.Leave
        ' Leave on value box 7 passes 7. Copying this handler for a new box without changing the
        ' literal would send that box's events under index 7.
        txtPropValueToLeave(sender, e, 7)
    End Sub
    Private Sub _txtPropValue_7_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_7.MouseMove
        txtPropValueToMouseMove(sender, e, 7)
    End Sub
    Private Sub _txtPropValue_7_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_7.TextChanged
        txtPropValueToTextChanged(sender, e, 7)
    End Sub
    Private Sub _txtPropValue_8_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_8.Enter
        txtPropValueToEnter(sender, e, 8)
    End Sub
    Private Sub _txtPropValue_8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_8.KeyDown
        txtPropValueToKeyDown(sender, e, 8)
    End Sub
    Private Sub _txtPropValue_8_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_8.KeyUp
        txtPropValueToKeyUp(sender, e, 8)
    End Sub
    Private Sub _txtPropValue_8_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_8.Leave
        txtPropValueToLeave(sender, e, 8)
    End Sub
    Private Sub _txtPropValue_8_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_8.MouseMove
        txtPropValueToMouseMove(sender, e, 8)
    End Sub
    Private Sub _txtPropValue_8_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_8.TextChanged
        ' Value box 8's TextChanged forward passes 8, the last value index below the range the
        ' name handlers also use.
        txtPropValueToTextChanged(sender, e, 8)
    End Sub
    Private Sub _txtPropValue_9_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_9.Enter
        ' From value box 9 upward, the same numbers are also sent by name handlers, but to the
        ' separate txtPropName… routines.
        txtPropValueToEnter(sender, e, 9)
    End Sub
    Private Sub _txtPropValue_9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_9.KeyDown
        txtPropValueToKeyDown(sender, e, 9)
    End Sub
    Private Sub _txtPropValue_9_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_9.KeyUp
        txtPropValueToKeyUp(sender, e, 9)
    End Sub
    Private Sub _txtPropValue_9_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_9.Leave
        txtPropValueToLeave(sender, e, 9)
    End Sub
    Private Sub _txtPropValue_9_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_9.MouseMove
        txtPropValueToMouseMove(sender, e, 9)
    End Sub
    Private Sub _txtPropValue_9_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_9.TextChanged
        txtPropValueToTextChanged(sender, e, 9)
    End Sub
    Private Sub _txtPropValue_10_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_10.Enter
        txtPropValueToEnter(sender, e, 10)
    End Sub
    Private Sub _txtPropValue_10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_10.KeyDown
        ' KeyDown on value box 10 shares its e object with the shared routine, so any Handled flag
        ' set there applies to this keystroke.
        txtPropValueToKeyDown(sender, e, 10)
    End Sub
    Private Sub _txtPropValue_10_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_10.KeyUp
        txtPropValueToKeyUp(sender, e, 10)
    End Sub
    Private Sub _txtPropValue_10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_10.Leave
        txtPropValueToLeave(sender, e, 10)
    End Sub
    Private Sub _txtPropValue_10_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_10.MouseMove
        txtPropValueToMouseMove(sender, e, 10)
    End Sub
    Private Sub _txtPropValue_10_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_10.TextChanged
        txtPropValueToTextChanged(sender, e, 10)
    End Sub
    Private Sub _txtPropValue_11_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_11.Enter
        txtPropValueToEnter(sender, e, 11)
    End Sub
    Private Sub _txtPropValue_11_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_11.KeyDown
        txtPropValueToKeyDown(sender, e, 11)
    End Sub
    Private Sub _txtPropValue_11_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_11.KeyUp
        ' KeyUp for value box 11 passes 11 and follows the KeyDown forward for the same key.
        txtPropValueToKeyUp(sender, e, 11)
    End Sub
    Private Sub _txtPropValue_11_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_11.Leave
        txtPropValueToLeave(sender, e, 11)
    End Sub
    Private Sub _txtPropValue_11_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_11.MouseMove
        txtPropValueToMouseMove(sender, e, 11)
    End Sub
    Private Sub _txtPropValue_11_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_11.TextChanged
        txtPropValueToTextChanged(sender, e, 11)
    End Sub
    Private Sub _txtPropValue_12_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_12.Enter
        txtPropValueToEnter(sender, e, 12)
    End Sub
    Private Sub _txtPropValue_12_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_12.KeyDown
        txtPropValueToKeyDown(sender, e, 12)
    End Sub
    Private Sub _txtPropValue_12_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_12.KeyUp
        txtPropValueToKeyUp(sender, e, 12)
    End Sub
    Private Sub _txtPropValue_12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_12.Leave
        ' Leave on value box 12 passes 12. It runs after the TextChanged calls for any edits made
        ' while the box had focus.
        txtPropValueToLeave(sender, e, 12)
    End Sub
    Private Sub _txtPropValue_12_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_12.MouseMove
        txtPropValueToMouseMove(sender, e, 12)
    End Sub
    Private Sub _txtPropValue_12_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_12.TextChanged
        txtPropValueToTextChanged(sender, e, 12)
    End Sub
    Private Sub _txtPropValue_13_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_13.Enter
        txtPropValueToEnter(sender, e, 13)
    End Sub
    Private Sub _txtPropValue_13_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_13.KeyDown
        txtPropValueToKeyDown(sender, e, 13)
    End Sub
    Private Sub _txtPropValue_13_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_13.KeyUp
        txtPropValueToKeyUp(sender, e, 13)
    End Sub
    Private Sub _txtPropValue_13_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_13.Leave
        txtPropValueToLeave(sender, e, 13)
    End Sub
    Private Sub _txtPropValue_13_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropValue_13.MouseMove
        ' Hovering over value box 13 reaches the shared MouseMove routine with 13, repeatedly
        ' while the pointer moves.
        txtPropValueToMouseMove(sender, e, 13)
    End Sub
    Private Sub _txtPropValue_13_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_13.TextChanged
        txtPropValueToTextChanged(sender, e, 13)
    End Sub
    ''' <summary>
    ''' Value box 14 has the highest value index handled here. Its Enter forward passes 14 like the
    ''' boxes before it.
    ''' </summary>
    Private Sub _txtPropValue_14_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtPropValue_14.Enter
        txtPropValueToEnter(sender, e, 14)
    End Sub
    Private Sub _txtPropValue_14_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_14.KeyDown
        ' The KeyDown forward for value box 14 matches the others: sender and e unchanged, with
        ' index 14 added.
        txtPropValueToKeyDown(sender, e, 14)
    End Sub
    Private Sub _txtPropValue_14_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropValue_14.KeyUp
        ' KeyUp for value box 14 ends the keystroke sequence begun by the KeyDown forward above,
        ' and both calls carry 14.
        txtPropValueToKeyUp(sender, e, 14)
    End Sub
#End Region
End Class
