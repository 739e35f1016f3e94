' Holds the shared tool objects, the user dialogs and the language lookup. While fTools.data has a
' request element, ConfirmAsk, alert and MyMsgBox log their text through fTools.AddFormInfo
' instead of showing a box, and the two asking functions answer Cancel. fTools must be assigned
' before any member here runs, since each one reads fTools.data.
Option Compare Text
Module ftTransfer
    Private Const NO_LANG_AVAIL = "Text is not available in current language. "
    '
    '   Globální obsahy tříd
    '
    Friend fTools As CblvTlsMaster
    Friend recntProps As New CblvToolRecProps
    Friend ftUpdater As New CdatUpdater
    '
    '   Globální dotazy a sdělení
    '
    Friend ReadOnly Property UnderRequest As Boolean
        Get
            ' True whenever a request element exists, which switches the dialogs below to logging.
            Return Not (fTools.data.RequestElem Is Nothing)
        End Get
    End Property

    Friend Function ConfirmAsk(ByRef strAsk As String, Optional ByRef blnWithCancel As Boolean = False) As MsgBoxResult
        If UnderRequest Then
            Call fTools.AddFormInfo("ASK: " & strAsk & " » CANCEL!", False)
            Return MsgBoxResult.Cancel
        Else
            ' The title gains the suffix " - dotaz", and blnWithCancel only decides whether Cancel
            ' is offered.
            Return MsgBox(strAsk, IIf(blnWithCancel, MsgBoxStyle.YesNoCancel, MsgBoxStyle.YesNo), fTools.data.Caption & " - dotaz")
        End If
    End Function

    Friend Sub alert(ByRef strText As String)
        If UnderRequest Then
            Call fTools.AddFormInfo("ALERT: " & strText, False)
        Else
            MsgBox(strText, MsgBoxStyle.OkOnly, fTools.data.Caption & " - info:")
        End If
    End Sub

    Friend Function MyMsgBox(ByRef strPrompt As String, Optional ByRef objButtons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByRef strTitle As String = "") As MsgBoxResult
        If UnderRequest Then
            Call fTools.AddFormInfo("MsgBox: " & strPrompt & " » CANCEL!", False)
            Return MsgBoxResult.Cancel
        Else
            ' Because strTitle is ByRef, a caller passing a variable gets the caption written
            ' back.
            If strTitle = "" Then strTitle = fTools.data.Caption
            Return MsgBox(strPrompt, objButtons, strTitle)
        End If
    End Function
    '
    '   Jazyk
    '
    ' Funkce vrátí text ze zdroje v aktuálním jazyce.
    Friend Function ftLang(ByRef strFile As String, ByVal intGroup As Int16, ByVal intItem As Int16, Optional ByVal intPart As Int16 = 1, Optional ByVal blnNoTextIfMissing As Boolean = False) As String
        Try
            ' If no item matches, objItem is Nothing and getAttribute throws, which lands in the
            ' Catch.
            Dim objItem As MSXML2.IXMLDOMElement = fTools.data.Settings.LangElem.selectSingleNode("file[@name='" & strFile & "']/group[@no=" & intGroup & "]/item[@no=" & intItem & "]")
            ftLang = objItem.getAttribute("part-" & intPart)
        Catch eXmlError As Exception
            If Not blnNoTextIfMissing Then ftLang = NO_LANG_AVAIL Else ftLang = ""
        End Try
        ' A found but empty attribute gets the same fallback as a missing item.
        If ftLang = "" And Not blnNoTextIfMissing Then ftLang = NO_LANG_AVAIL
        ' Found text gains a trailing space, so "Soubor" becomes "Soubor ".
        If blnNoTextIfMissing And ftLang <> "" Then ftLang &= " "
    End Function

End Module
