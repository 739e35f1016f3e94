''' <summary>
''' Shows a list of settings and reports which button closed the form. A caller sets SourceMode and
''' AppRefLabel, fills the list with SetListOfItems from an XML query result, then reads sResult
''' once the form closes.
''' </summary>
Public Class dlgXSettsTransfer
    ''' <summary>
    ''' Only cmdUpdate sets "update", so any other way of closing reports "close".
    ''' </summary>
    Private mstrResult As String = "close"
    Private mblnSourceMode As Boolean = False

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        mstrResult = "close"
        Me.Close()
    End Sub

    Private Sub cmdUpdate_Click(sender As Object, e As EventArgs) Handles cmdUpdate.Click
        mstrResult = "update"
        Me.Close()
    End Sub

    Private Sub dlgXSettsTransfer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetLabelsByMode()
    End Sub

    Friend ReadOnly Property sResult As String
        Get
            Return mstrResult
        End Get
    End Property

    Friend Property SourceMode As Boolean
        Get
            Return mblnSourceMode
        End Get
        Set(value As Boolean)
            ' Load also relabels, so setting this before the form is shown still takes effect.
            If mblnSourceMode <> value Then
                mblnSourceMode = value
                SetLabelsByMode()
            End If
        End Set
    End Property

    Private Sub SetLabelsByMode()
        Me.Text = rpLang("dlgXSettsTransfer", 51, 1, 1, False, "", False)
        ' In source mode both buttons use variant 2, otherwise 1, while the title is the same in
        ' both modes.
        cmdClose.Text = rpLang("dlgXSettsTransfer", 51, 2, CShort(IIf(mblnSourceMode, 2, 1)), False, "", False)
        cmdUpdate.Text = rpLang("dlgXSettsTransfer", 51, 3, CShort(IIf(mblnSourceMode, 2, 1)), False, "", False)
    End Sub

    Friend Property AppRefLabel As String
        Get
            Return lblSrvRef.Text
        End Get
        Set(value As String)
            lblSrvRef.Text = value
        End Set
    End Property

    Friend Sub SetListOfItems(ByRef objQryResElm As MSXML2.IXMLDOMElement)

        Dim objQryResNodes As MSXML2.IXMLDOMNodeList

        ' Clearing first makes a repeated call replace the list rather than add to it.
        lstXSettings.Items.Clear()

        ' A row missing any of name, type or label is skipped, even though label is never
        ' displayed.
        objQryResNodes = objQryResElm.selectNodes("result/row[@name and @type and @label]")

        For Each objQryResRowElm As MSXML2.IXMLDOMElement In objQryResNodes
            ' A row with name "A" and type "int" is listed as "A (int): " followed by its value
            ' attribute.
            lstXSettings.Items.Add(objQryResRowElm.getAttribute("name") & " (" & objQryResRowElm.getAttribute("type") & "): " & rpU.GetAttribute(objQryResRowElm, "value"))
        Next

    End Sub

End Class
