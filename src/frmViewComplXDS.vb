' Browses the complete XDS document of one version so the user can choose a document or interface
' definition, or a node inside its content, for calling code. SetViewByPath resolves the path in
' txtPath against that document, fills both child lists and the properties box, and stores the
' chosen segment and its element children for the Sel* properties and SelChd* functions. Callers
' load or switch versions through EnsureXDS, may set RefToStartShow, and read the results after
' the form hides itself. Search, parent navigation, clipboard copy and preview all act on the same
' path, and Option Compare Text makes string comparisons case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2

Partial Friend Class frmViewComplXDS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The XDS being browsed. LoadXDS either rereads it from a version folder or replaces it with
    ''' the document handed over in rpData.CompleteXdsForView. Every lookup in SetViewByPath and
    ''' NewFind runs against it.
    ''' </summary>
    Private mobjComplXDS As New DOMDocument60
    ''' <summary>
    ''' DAD document filled only by LoadDAD and exposed through VersDAD; nothing in this form
    ''' queries it.
    ''' </summary>
    Private mobjVersDAD As New DOMDocument60
    ''' <summary>
    ''' Result of the last search, indexed by mlngFndItm. The Load handler gives it a node list
    ''' before the first SetViewByPath, because SetViewByPath reads its length on every call.
    ''' </summary>
    Private mobjFoundList As IXMLDOMNodeList 'XDS soubor při vyhledávání daného atributu
    ''' <summary>
    ''' Version folder name of the XDS now held in mobjComplXDS; it stays empty until the first
    ''' successful load.
    ''' </summary>
    Private mstrVersionOfLoadedXDS As String
    ''' <summary>
    ''' Version requested by a caller. LoadXDS fills it from the globally selected version when it
    ''' is empty. HideTheWindow clears it, so each showing starts with no explicit request.
    ''' </summary>
    Private mstrVersionToXDSLoad As String
    ''' <summary>
    ''' Path to open on the next SetViewByPath. That call copies it into txtPath and then clears it,
    ''' so it applies only once.
    ''' </summary>
    Private mstrRefToStartShow As String

    'odkaz na aktuálně otevřený popřípadě nejposlednější otevřený segment
    Private mstrSegmDocName As String 'jméno otevřeného dokumentu nebo rozhraní
    Private mstrSegmDadPath As String '(dad-path) # jednoznačný odkaz
    ''' <summary>
    ''' Filled from pdk-dad-path at definition level and from key-dad-path for a segment;
    ''' cmdUseKeyRef copies it into mstrSegmDadPath.
    ''' </summary>
    Private mstrSKeyDadPath As String '(key-dad-path) hodnota klíče dokumentu
    Private mstrFrgnDadPath As String '(foreign-dad-path)
    Private mstrFrgnDocName As String
    ''' <summary>
    ''' For the path 'DOC/a/b' this holds '/a/b', the part of the path from its first '/'.
    ''' </summary>
    Private mstrSegmRefInDc As String '"cesta" + jméno segmentu # jedinečná ale viditelná
    ''' <summary>
    ''' Last key of the path, for example 'b' for 'DOC/a/b'. It stays empty at definition level,
    ''' which cmdUseKeyRef treats as the definition key case.
    ''' </summary>
    Private mstrSegmentName As String

    'odkazy na vypsané potomky otevřeného segmentu, ukládání do "pole"
    Private mstrChRefInDc() As String 'view
    ''' <summary>
    ''' This array, mstrChRefInDc above and the four below are parallel. SetViewByPath appends one
    ''' entry to each of them for every element child, so a single index picks the same child in all
    ''' six, and the SelChd* functions read them by that index.
    ''' </summary>
    Private mstrChDadPath() As String 'dad-path "index"
    Private mstrChildName() As String
    Private mstrChldKeyDP() As String 'hodnota @key-dad-path potomka
    Private mstrChdFrgnDP() As String 'hodnota @foreign-dad-path potomka
    Private mstrChdFnDcNm() As String 'hodnota @source:Document_name


    ''' <summary>
    ''' Whether cmdAllChildren may appear. SetViewByPath applies it only when a path below a
    ''' definition is shown, and hides the button on the document list and at definition level.
    ''' </summary>
    Private mblnShowAllBtn As Boolean
    ''' <summary>
    ''' Empty template. SetViewByPath gives each child array a clone of it, so the arrays start
    ''' empty on every view instead of keeping the previous segment's children.
    ''' </summary>
    Private mstrEmptyArr() As String = New String() {}

    'proměnné ukládající odpovědi formuláře
    Private mblnUseAllCh As Boolean 'true, pokud jsou odkazovány všechny potomky, tj. potomci mají dotaz
    Private mblnAnyChild As Boolean 'true pokud se podařilo nalézt vyplněný navolený segment (ku jehož potomkům bude následovat dotaz)

    ''' <summary>
    ''' Last search expression, offered as the default text the next time the search box opens.
    ''' </summary>
    Private mstrFindExpr As String
    ''' <summary>
    ''' True when the path's first key is empty. The lists then show document and interface names
    ''' instead of a definition's children.
    ''' </summary>
    Private mblnDocList As Boolean
    ''' <summary>
    ''' Set by HideTheWindow. While it is True, closing the form keeps the selected segment fields
    ''' for callers.
    ''' </summary>
    Private mblnUseRefs As Boolean 'Použije pro dotazy odkazy
    ''' <summary>
    ''' SetViewByPath clears it, and a key press or ToSuperior sets it. The next double-click on a
    ''' list then only clears it instead of navigating.
    ''' </summary>
    Private mblnKeyDown As Boolean 'Událost KeyDown na formuláři vynuluje Dblclick
    ''' <summary>
    ''' Set only by the Load handler after a successful LoadXDS. SetViewByPath does nothing while it
    ''' is False, and EnsureXDS then returns False.
    ''' </summary>
    Private mblnLoaded As Boolean
    ''' <summary>
    ''' Zero-based position in mobjFoundList of the hit being shown. The arrow buttons move it and
    ''' SetViewByPath clamps it.
    ''' </summary>
    Private mlngFndItm As Integer
    ''' <summary>
    ''' The XDS last copied to role.xds for preview; another path means the next preview copies it.
    ''' </summary>
    Private mstrCmpXdsPath As String

    ''' <summary>
    ''' Moves the path up one key, rebuilds the view and selects the entry for the key just left.
    ''' For 'DOC/a/b' the split gives DOC, a and b. The last item is remembered and blanked, Join
    ''' yields 'DOC/a/', and cutting the trailing slash leaves 'DOC/a'. A path without '/' becomes
    ''' empty, which shows the document list.
    ''' </summary>
    Private Sub ToSuperior()
        Dim strPartsOfArray() As String
        Dim strLastPartofPath As String
        '------------------------------------------------------------------------
        ' vypostavení cesty o klíč výš a tím docílení aktualizace
        '------------------------------------------------------------------------
        Dim intI As Short
        Dim strCompare As String

        strLastPartofPath = ""

        'vypostaví txtPath o jeden klíč výš
        If InStr(1, Me.txtPath.Text, "/", CompareMethod.Text) >= 1 Then
            strPartsOfArray = Split(Me.txtPath.Text, "/")
            strLastPartofPath = strPartsOfArray(UBound(strPartsOfArray))
            strPartsOfArray(UBound(strPartsOfArray)) = ""
            Me.txtPath.Text = Join(strPartsOfArray, "/")
            Me.txtPath.Text = Mid(Me.txtPath.Text, 1, Len(Me.txtPath.Text) - 1)
        Else
            Me.txtPath.Text = ""
        End If

        ' False means not search mode, so the path just built is used instead of the current
        ' search hit.
        SetViewByPath(False)
        'nastaví výběr na položku, ze které se vystoupilo
        If Me.chkSort.CheckState = CheckState.Checked Then
            For intI = 0 To Me.lstChildListSorted.Items.Count - 1
                ' List entries are a name followed by a space and a marker, so the text before the
                ' first space is compared with the key just left; under Option Compare Text the
                ' match ignores case.
                strCompare = RpTransfer.rpU.SubstrBefore(Me.lstChildListSorted.Items(intI), " ")
                If strCompare = strLastPartofPath Then
                    ' Setting the flag after SetViewByPath cleared it means the next double-click
                    ' on the list is swallowed instead of opening a child.
                    Me.mblnKeyDown = True
                    Me.lstChildListSorted.SelectedIndex = intI
                    Exit For
                End If
            Next intI
        Else
            For intI = 0 To Me.lstChildListNotSorted.Items.Count - 1
                strCompare = RpTransfer.rpU.SubstrBefore(Me.lstChildListNotSorted.Items(intI), " ")
                If strCompare = strLastPartofPath Then
                    Me.mblnKeyDown = True
                    Me.lstChildListNotSorted.SelectedIndex = intI
                    Exit For
                End If
            Next intI
        End If

    End Sub

    ''' <summary>
    ''' Opens role-x-preview.htm from the viewer subfolder of the system folder in help, once
    ''' PrepareDefPreview has written the current document name into init-preview.xml. With an empty
    ''' path only a message is shown. When preparation fails, nothing is opened.
    ''' </summary>
    Private Sub ShowXds()
        Dim strPath As String
        Dim strHelpMsg As String

        strPath = RpTransfer.rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & RpTransfer.rpSettings.System_Renamed.SfViewer
        If Me.txtPath.Text = "" Then
            strHelpMsg = "frmViewComplXDS"
            MsgBox(RpTransfer.rpLang(strHelpMsg, 1, 1, 1, False, "", False), vbOKOnly, RpTransfer.rpData.Caption)
        Else
            'příprava init-preview.xml
            If Not PrepareDefPreview() Then Exit Sub
            'v Helpu
            RpTransfer.rpFrmLdr.Help.ShowPage(strPath & "\" & "role-x-preview.htm")
        End If

    End Sub

    ''' <summary>
    ''' Returns True only after init-preview.xml has parsed, role.xds is in place and the file is
    ''' saved with the document name. Every failure shows a message and returns the default False.
    ''' </summary>
    Private Function PrepareDefPreview() As Boolean
        Dim strTempPath As String
        'nahraje init-preview.xml, zapíše do něj aktuální dokument (txtPath)
        'a zkopíruje XDS zvolené verze do role.xds

        Dim objInitPreviewXmlDoc As New DOMDocument60
        Dim strHelpMsg As String
        Dim strInitPreviewXmlPath As String
        strInitPreviewXmlPath = RpTransfer.rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & RpTransfer.rpSettings.System_Renamed.SfViewer

        objInitPreviewXmlDoc.load(strInitPreviewXmlPath & "\" & "init-preview.xml")
        If objInitPreviewXmlDoc.parseError.errorCode <> 0 Then
            strHelpMsg = "frmViewComplXDS"
            MsgBox(RpTransfer.rpLang(strHelpMsg, 1, 2, 1, False, "", False) & vbCrLf & strInitPreviewXmlPath & "\init-preview.xml" & vbCrLf & objInitPreviewXmlDoc.parseError.reason, vbOKOnly, RpTransfer.rpData.Caption)
            Exit Function
        End If
        ' Only the first key of the path, the document or interface name, goes into the file.
        ' Appending '/' makes sure a separator is present, so 'DOC' gives a value as well as
        ' 'DOC/a/b'.
        strTempPath = RpTransfer.rpU.SubstrBefore(Me.txtPath.Text & "/", "/")
        ' role.xds is copied whenever the loaded version's XDS differs from the one last copied,
        ' and later previews reuse it. A failed copy resets the field, so the next preview tries again.
        Dim strVersXdsPath As String = RpTransfer.rpSettings.AppSettings.BasicReplicFoldersVersions & "\" & mstrVersionOfLoadedXDS & "\" & RpTransfer.rpSettings.System_Renamed.SfDevelop & "\" & RpTransfer.rpSettings.System_Renamed.FlDevlXDS
        ' The field is updated before CopyFile runs, which is why a failed copy has to reset it.
        ' The comparison ignores case under Option Compare Text.
        Select Case mstrCmpXdsPath
            Case Is <> strVersXdsPath
                mstrCmpXdsPath = strVersXdsPath
                If Not RpTransfer.rpU.CopyFile(mstrCmpXdsPath, strInitPreviewXmlPath & "\" & "role.xds", False) Then
                    strHelpMsg = "frmViewComplXDS"
                    Dim strHelpMsgEl1 As String = RpTransfer.rpLang(strHelpMsg, 1, 3, 1, False, "", False)
                    Dim strHelpMsgEl2 As String = mstrCmpXdsPath
                    strHelpMsg = "frmViewComplXDS"
                    Dim strHelpMsgEl3 As String = RpTransfer.rpLang(strHelpMsg, 1, 3, 2, False, "", False)
                    MsgBox(strHelpMsgEl1 + strHelpMsgEl2 + strHelpMsgEl3, vbOKOnly, RpTransfer.rpData.Caption)
                    mstrCmpXdsPath = ""
                    Exit Function
                End If
        End Select


        ' The name is set on the root element. The file is saved only after the copy step
        ' succeeded, so a failed copy leaves init-preview.xml on disk unchanged.
        objInitPreviewXmlDoc.documentElement.setAttribute("doc-name", strTempPath)

        objInitPreviewXmlDoc.save(strInitPreviewXmlPath & "\" & "init-preview.xml")
        Return True
    End Function

    ''' <summary>
    ''' LoadXDS(True) rereads the XDS even when the requested and loaded versions match; with
    ''' nothing requested it rereads the loaded version. The DAD is then reread from the selected
    ''' version. The lists are not rebuilt here.
    ''' </summary>
    Private Sub cmdActualize_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdActualize.Click
        LoadXDS(True)
        LoadDAD()
    End Sub

    ''' <summary>
    ''' Ends the dialog with all element children as the result, but only when the current segment
    ''' has at least one. HideTheWindow(True, True) sets both mblnUseRefs and mblnUseAllCh, so
    ''' callers read the arrays through SelChd* and UseResultArray.
    ''' </summary>
    Private Sub cmdAllChildren_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdAllChildren.Click
        Dim strHelpMsg As String
        If Not mblnAnyChild Then
            strHelpMsg = "frmViewComplXDS"
            MsgBox(RpTransfer.rpLang(strHelpMsg, 1, 4, 1, False, "", False), vbOKOnly, RpTransfer.rpData.Caption)
        Else
            HideTheWindow(True, True)
        End If
    End Sub

    ''' <summary>
    ''' Cancel path. Both result flags are cleared and the selected segment emptied before hiding,
    ''' so callers reading the Sel* properties get empty strings.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdClose.Click
        mblnUseRefs = False
        mblnUseAllCh = False
        ClearSelSegment()
        HideTheWindow()
    End Sub

    ''' <summary>
    ''' Copies the part of the path from its first '/' to the clipboard: 'DOC/a/b' copies '/a/b'. A
    ''' path with no '/' copies nothing, and the clipboard keeps its content.
    ''' </summary>
    Private Sub MakeACopy()
        Dim strCopyText As String

        If InStr(1, Me.txtPath.Text, "/", CompareMethod.Text) = 0 Then
            Exit Sub
        End If

        strCopyText = Mid(Me.txtPath.Text, InStr(1, Me.txtPath.Text, "/", CompareMethod.Text))

        If strCopyText = "" Then
            Exit Sub
        End If

        My.Computer.Clipboard.SetText(strCopyText)

    End Sub

    Private Sub NewFind()
        Dim strFindExpression As String
        Dim strHelpMsg As String
        ' Příklad volby zadané: @name=BUDO01
        ' print-variable[@name=BUDO01]
        strHelpMsg = "frmViewComplXDS"
        Dim strHelpMsgEl1 As String = RpTransfer.rpLang(strHelpMsg, 1, 5, 1, False, "", False)
        strHelpMsg = "frmViewComplXDS"
        strFindExpression = InputBox(strHelpMsgEl1, RpTransfer.rpLang(strHelpMsg, 1, 5, 2, False, "", False), Me.mstrFindExpr)
        ' Cancelling or entering nothing returns an empty string, which leaves the previous
        ' expression and its results untouched.
        If strFindExpression = "" Then Exit Sub
        Me.mstrFindExpr = strFindExpression
        ' An invalid predicate makes selectNodes raise an error before the assignment. The handler
        ' shows the error text and mobjFoundList keeps its previous list.
        On Error GoTo ErrRtn
        Me.mobjFoundList = Me.mobjComplXDS.selectNodes("//*[name()='DocumentDef' or name()='InterfaceDef']/content//*" + "[" & strFindExpression & "]")
        On Error GoTo 0

        ' A new search always starts at the first hit.
        mlngFndItm = 0
        If Me.mobjFoundList.length = 0 Then
            strHelpMsg = "frmViewComplXDS"
            MsgBox(RpTransfer.rpLang(strHelpMsg, 1, 6, 1, False, "", False), vbOKOnly, RpTransfer.rpData.Caption)
            ' With no hit the search box reopens with the same expression prefilled. This repeats
            ' until the user cancels, enters a failing expression or gets hits.
            cmdFind_Click(cmdFind, New System.EventArgs())
            Exit Sub
        Else
            ' True makes SetViewByPath take its path from the hit at mlngFndItm.
            Me.SetViewByPath(True)
        End If
        Exit Sub

ErrRtn:
        strHelpMsg = "frmViewComplXDS"
        MsgBox(RpTransfer.rpLang(strHelpMsg, 1, 7, 1, False, "", False) & Err.Description, vbOKOnly, RpTransfer.rpData.Caption)
        On Error GoTo 0
    End Sub

    Private Sub cmdFind_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdFind.Click
        NewFind()
    End Sub

    ''' <summary>
    ''' Passes the text selected in the properties box to the expression recognition dialog and
    ''' shows that dialog modally. With nothing selected, the output box gets an empty string.
    ''' </summary>
    Private Sub cmdRcg_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdRcg.Click
        'Okno pro rozpoznání výrazu
        RpTransfer.rpFrmLdr.ExprRecognize.txtOutput.Text = Me.txtProperties.SelectedText

        RpTransfer.rpFrmLdr.ExprRecognize.ShowDialog()
    End Sub

    Private Sub cmdTlBackward_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdTlBackward.Click
        ' Stepping before the first hit is allowed here; SetViewByPath clamps the index back to 0.
        Me.mlngFndItm = Me.mlngFndItm - 1
        SetViewByPath(True)
    End Sub

    Private Sub cmdTlCopy_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdTlCopy.Click
        MakeACopy()
    End Sub

    Private Sub cmdTlCross_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdTlCross.Click
        ' Clearing the path returns to the list of all documents and interfaces.
        Me.txtPath.Text = ""
        SetViewByPath()
    End Sub

    Private Sub cmdTlForward_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdTlForward.Click
        ' Stepping past the last hit is clamped by SetViewByPath: with 3 hits, index 2 becomes 3
        ' and is set back to 2.
        Me.mlngFndItm = Me.mlngFndItm + 1
        SetViewByPath(True)
    End Sub

    Private Sub cmdTlToSuperior_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdTlToSuperior.Click
        Me.ToSuperior()
    End Sub

    Private Sub cmdUseKeyRef_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdUseKeyRef.Click
        'odkaz na klíč vybraného segmentu
        mstrSegmDadPath = mstrSKeyDadPath
        If mstrSegmentName = "" Then
            mstrSegmentName = "pdk"
            mstrSegmRefInDc = "/@dkey"
        Else
            mstrSegmentName = mstrSegmentName & "_fdk"
            mstrSegmRefInDc = mstrSegmRefInDc & "/@fdk"
        End If
        HideTheWindow(True)
    End Sub

    Private Sub cmdUseRef_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdUseRef.Click
        ' Returns the current segment as shown. Passing True sets mblnUseRefs, so the Sel* fields
        ' survive a later close of the form.
        HideTheWindow(True)
    End Sub

    Private Sub cmdView_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdView.Click
        Me.ShowXds()
    End Sub


    ''' <summary>
    ''' Returns True only when an XDS is loaded after the call. The first call runs the Load handler
    ''' directly. Later calls reload only when an explicit version differs from the loaded one, or,
    ''' with none requested, when the loaded version differs from the global selection. With 'V1'
    ''' loaded, a request of 'V2' reloads, and a request of 'V1' loads nothing.
    ''' </summary>
    Public Function EnsureXDS(Optional ByRef strVerToLoadXds As String = "") As Boolean
        '==============================================================================
        ' Unified gate for loading XDS. Decides according to properties
        ' if load or not.
        '==============================================================================
        '
        ' strVerToLoadXds   (optional) if provided it is assigned to property VersionToXDSLoad

        If strVerToLoadXds <> "" Then Me.VersionToXDSLoad = strVerToLoadXds

        If Not Me.mblnLoaded Then
            ' On the first call the Load handler does the loading. It hides the window and leaves
            ' mblnLoaded False when no version is selected or the load fails.
            Call frmViewComplXDS_Load(Me, New System.EventArgs())
        ElseIf Me.mstrVersionToXDSLoad <> "" And _
                Me.mstrVersionOfLoadedXDS <> "" And _
                Me.mstrVersionToXDSLoad <> Me.mstrVersionOfLoadedXDS Then

            ' A failed reload has already hidden the form; the function returns False.
            If Not Me.LoadXDS() Then Exit Function
            ' A pending start path is applied right after the reload, so it is resolved against
            ' the new document.
            If (Me.RefToStartShow <> "") Then Me.SetViewByPath(False)

        ElseIf Me.mstrVersionToXDSLoad = "" And _
                Me.mstrVersionOfLoadedXDS <> "" And _
                Me.mstrVersionOfLoadedXDS <> RpTransfer.rpData.SubfldOfSelectVers Then

            If Not Me.LoadXDS() Then Exit Function
            If (Me.RefToStartShow <> "") Then Me.SetViewByPath(False)

        End If

        If Not Me.mblnLoaded Then Exit Function

        EnsureXDS = True
    End Function

    ''' <summary>
    ''' Each activation navigates to rpData.ComplXdsViewPath when it is set, replacing whatever path
    ''' the user had typed.
    ''' </summary>
    Private Sub frmViewComplXDS_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Dim strPath As String

        strPath = RpTransfer.rpData.ComplXdsViewPath
        If strPath <> "" Then
            Me.txtPath.Text = strPath
            SetViewByPath()
        End If
    End Sub

    ''' <summary>
    ''' Sets the localized captions and tooltips and hides the Opening and SqlSelectMaker forms. It
    ''' then loads the XDS of the selected version and shows its document list. EnsureXDS also calls
    ''' this handler directly.
    ''' </summary>
    Private Sub frmViewComplXDS_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        Dim strHelpMsg As String


        Me.ToolTip1.SetToolTip(Me.cmdTlCopy, RpTransfer.rpLang("frmViewComplXDS", 51, 1, 1, False, "", False))
        Me.ToolTip1.SetToolTip(Me.cmdTlBackward, RpTransfer.rpLang("frmViewComplXDS", 51, 2, 1, False, "", False))
        Me.ToolTip1.SetToolTip(Me.cmdTlForward, RpTransfer.rpLang("frmViewComplXDS", 51, 3, 1, False, "", False))
        Me.ToolTip1.SetToolTip(Me.cmdTlCross, RpTransfer.rpLang("frmViewComplXDS", 51, 4, 1, False, "", False))
        strHelpMsg = "frmViewComplXDS"
        Me.cmdAllChildren.Text = RpTransfer.rpLang(strHelpMsg, 51, 5, 1, False, "", False)
        Me.ToolTip1.SetToolTip(Me.cmdAllChildren, RpTransfer.rpLang("frmViewComplXDS", 51, 6, 1, False, "", False))
        Me.ToolTip1.SetToolTip(Me.cmdActualize, RpTransfer.rpLang("frmViewComplXDS", 51, 7, 1, False, "", False))
        Me.chkPrefix.Text = "prefix" 'skutečně
        Me.ToolTip1.SetToolTip(Me.chkPrefix, RpTransfer.rpLang("frmViewComplXDS", 51, 8, 1, False, "", False))
        strHelpMsg = "frmViewComplXDS"
        Me.cmdUseKeyRef.Text = RpTransfer.rpLang(strHelpMsg, 51, 9, 1, False, "", False)
        Me.ToolTip1.SetToolTip(Me.cmdUseKeyRef, RpTransfer.rpLang("frmViewComplXDS", 51, 10, 1, False, "", False))
        strHelpMsg = "frmViewComplXDS"
        Me.cmdUseRef.Text = RpTransfer.rpLang(strHelpMsg, 51, 11, 1, False, "", False)
        Me.ToolTip1.SetToolTip(Me.cmdUseRef, RpTransfer.rpLang("frmViewComplXDS", 51, 12, 1, False, "", False))
        strHelpMsg = "frmViewComplXDS"
        Me.chkCopyOnAnyChange.Text = RpTransfer.rpLang(strHelpMsg, 51, 13, 1, False, "", False)
        Me.ToolTip1.SetToolTip(Me.chkCopyOnAnyChange, RpTransfer.rpLang("frmViewComplXDS", 51, 14, 1, False, "", False))
        Me.ToolTip1.SetToolTip(Me.txtPath, RpTransfer.rpLang("frmViewComplXDS", 51, 15, 1, False, "", False))
        strHelpMsg = "frmViewComplXDS"
        Me.cmdFind.Text = RpTransfer.rpLang(strHelpMsg, 51, 16, 1, False, "", False)
        strHelpMsg = "frmViewComplXDS"
        Me.cmdView.Text = RpTransfer.rpLang(strHelpMsg, 51, 17, 1, False, "", False)
        strHelpMsg = "frmViewComplXDS"
        Me.chkSort.Text = RpTransfer.rpLang(strHelpMsg, 51, 18, 1, False, "", False)
        strHelpMsg = "frmViewComplXDS"
        Me.cmdClose.Text = RpTransfer.rpLang(strHelpMsg, 51, 19, 1, False, "", False)
        strHelpMsg = "frmViewComplXDS"
        Me.lblChildren.Text = RpTransfer.rpLang(strHelpMsg, 51, 20, 1, False, "", False)
        strHelpMsg = "frmViewComplXDS"
        Me.Label1.Text = RpTransfer.rpLang(strHelpMsg, 51, 21, 1, False, "", False)
        strHelpMsg = "frmViewComplXDS"
        Me.Text = RpTransfer.rpLang(strHelpMsg, 51, 22, 1, False, "", False)

        '==============================================================
        ' Hide Opening form, because from toolview could be started.
        '==============================================================

        Me.txtProperties.Text = ""

        RpTransfer.rpFrmLdr.Opening.Hide()
        RpTransfer.rpFrmLdr.SqlSelectMaker.Hide()

        ' Without a selected version nothing can be loaded, so the form hides and mblnLoaded stays
        ' False.
        If RpTransfer.rpData.SubfldOfSelectVers = "" Then
            strHelpMsg = "frmViewComplXDS"
            MsgBox(RpTransfer.rpLang(strHelpMsg, 1, 8, 1, False, "", False), vbOKOnly, RpTransfer.rpData.Caption)
            HideTheWindow()
        Else
            If Not LoadXDS() Then
                HideTheWindow()
            Else
                ' The found list must exist before SetViewByPath, which reads its length.
                ' mblnLoaded must also be True before that call, or it returns without drawing.
                mobjFoundList = mobjComplXDS.selectNodes("/XDS/ahoj")
                Me.mblnLoaded = True

                mobjComplXDS.setProperty("SelectionLanguage", "XPath")

                Me.SetViewByPath()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decides whether to load mobjComplXDS and where from. VB evaluates And before Or, so the
    ''' second test reads as (force and a version known) or (a version requested that differs from
    ''' the loaded one). Example: force, 'V1' loaded, nothing requested and no global selection.
    ''' That skips the early exit, passes the second test, takes 'V1' as the requested version and
    ''' rereads it from disk.
    ''' </summary>
    Private Function LoadXDS(Optional ByVal blnForce As Boolean = False) As Boolean
        Dim strHelpMsg As String

        ' An empty request falls back to the globally selected version, so the tests below usually
        ' see a non-empty request.
        If mstrVersionToXDSLoad = "" Then mstrVersionToXDSLoad = RpTransfer.rpData.SubfldOfSelectVers

        ' Early exit when the requested version is already loaded and no reread is forced.
        If Not blnForce And _
            mstrVersionToXDSLoad = mstrVersionOfLoadedXDS And _
            mstrVersionToXDSLoad <> "" Then
            LoadXDS = True
            Exit Function
        End If

        If blnForce And _
            (mstrVersionOfLoadedXDS <> "" Or mstrVersionToXDSLoad <> "") Or _
            mstrVersionToXDSLoad <> "" And mstrVersionToXDSLoad <> mstrVersionOfLoadedXDS Then

            ' A forced reread with nothing requested reloads the version already loaded.
            If blnForce And mstrVersionToXDSLoad = "" Then mstrVersionToXDSLoad = mstrVersionOfLoadedXDS

            ' On a failed load the loaded version is not updated and the form hides, which also
            ' clears the requested version; the function returns False.
            If Not mobjComplXDS.load(RpTransfer.rpSettings.AppSettings.BasicReplicFoldersVersions & "\" & mstrVersionToXDSLoad & "\" & RpTransfer.rpSettings.System_Renamed.SfDevelop & "\" & RpTransfer.rpSettings.System_Renamed.FlDevlXDS) Then
                strHelpMsg = "frmViewComplXDS"
                MsgBox(RpTransfer.rpLang(strHelpMsg, 1, 9, 1, False, "", False) & RpTransfer.rpSettings.AppSettings.BasicReplicFoldersVersions & "\" & mstrVersionToXDSLoad & "\" & RpTransfer.rpSettings.System_Renamed.SfDevelop & "\" & RpTransfer.rpSettings.System_Renamed.FlDevlXDS & ").", vbOKOnly, RpTransfer.rpData.Caption)
                HideTheWindow()


                Exit Function
            End If

            mstrVersionOfLoadedXDS = mstrVersionToXDSLoad
        ElseIf RpTransfer.rpData.CompleteXdsForView Is Nothing Or mstrVersionOfLoadedXDS <> RpTransfer.rpData.SubfldOfSelectVers Then
            'načítání ze souboru zvolené verze

            If Not mobjComplXDS.load(Me.SelectedVersXdsFilePath) Then
                strHelpMsg = "frmViewComplXDS"
                MsgBox(RpTransfer.rpLang(strHelpMsg, 1, 10, 1, False, "", False) & RpTransfer.rpSettings.AppSettings.BasicReplicFoldersVersions & "\" & RpTransfer.rpData.SubfldOfSelectVers & "\" & RpTransfer.rpSettings.System_Renamed.SfDevelop & "\" & RpTransfer.rpSettings.System_Renamed.FlDevlXDS & ").", vbOKOnly, RpTransfer.rpData.Caption)
                HideTheWindow()
                Exit Function
            End If

            mstrVersionOfLoadedXDS = RpTransfer.rpData.SubfldOfSelectVers

        Else
            ' Taken only when rpData.CompleteXdsForView is set and the loaded version equals the
            ' selected one. The shared document replaces mobjComplXDS and its own version is
            ' recorded, so later comparisons use that version.
            mobjComplXDS = RpTransfer.rpData.CompleteXdsForView
            mstrVersionOfLoadedXDS = RpTransfer.rpData.CompleteXdsOfVers

            'Tímto se uvede jako nedostupná proměnná, čemuž nic nebrání jednotnému načítání ostatních verzí
            RpTransfer.rpData.CompleteXdsForView = Nothing
            RpTransfer.rpData.CompleteXdsOfVers = ""
        End If

        LoadXDS = True
    End Function

    Private ReadOnly Property SelectedVersXdsFilePath() As String
        '==============================================================================
        ' Returns full path to selected version XDS
        '==============================================================================

        Get
            ' Same layout as the paths built in LoadXDS and PrepareDefPreview: versions folder,
            ' version, develop subfolder, then the XDS file name.
            SelectedVersXdsFilePath = RpTransfer.rpSettings.AppSettings.BasicReplicFoldersVersions + "\" + RpTransfer.rpData.SubfldOfSelectVers + "\" + RpTransfer.rpSettings.System_Renamed.SfDevelop + "\" + RpTransfer.rpSettings.System_Renamed.FlDevlXDS
        End Get
    End Property

    ''' <summary>
    ''' Loads the DAD file from the develop subfolder of the globally selected version, whichever
    ''' version's XDS is loaded. It returns True on success; otherwise it shows the path and returns
    ''' False.
    ''' </summary>
    Public Function LoadDAD() As Boolean
        Dim strHelpMsg As String

        If Not mobjVersDAD.load(RpTransfer.rpSettings.AppSettings.BasicReplicFoldersVersions & "\" & RpTransfer.rpData.SubfldOfSelectVers & "\" & RpTransfer.rpSettings.System_Renamed.SfDevelop & "\" & RpTransfer.rpSettings.System_Renamed.FlDevlDAD) Then
            strHelpMsg = "frmViewComplXDS"
            MsgBox(RpTransfer.rpLang(strHelpMsg, 1, 11, 1, False, "", False) & RpTransfer.rpSettings.AppSettings.BasicReplicFoldersVersions & "\" & RpTransfer.rpData.SubfldOfSelectVers & "\" & RpTransfer.rpSettings.System_Renamed.SfDevelop & "\" & RpTransfer.rpSettings.System_Renamed.FlDevlDAD & ").", vbOKOnly, RpTransfer.rpData.Caption)
            Exit Function
        End If
        LoadDAD = True

    End Function

    ''' <summary>
    ''' Rebuilds the whole view from txtPath. The first key resolves to a document or interface
    ''' definition, and the rest to a node under that definition's content. That node's named
    ''' children go into both lists, its properties go into the text box, and the segment and its
    ''' element children are recorded. With blnViewByList True and hits present, the path is first
    ''' replaced by the hit at mlngFndItm.
    ''' </summary>
    Public Sub SetViewByPath(Optional ByRef blnViewByList As Boolean = False)
        'Na základě xsl:attribute name="path"
        Dim objFoundNodes As MSXML2.IXMLDOMNodeList
        Dim objPropNodes As MSXML2.IXMLDOMNodeList
        Dim objFoundNode As MSXML2.IXMLDOMElement

        Dim objDefinitionNode As MSXML2.IXMLDOMElement
        Dim objTextNode As MSXML2.IXMLDOMNode

        Dim objChildNodesOfData As MSXML2.IXMLDOMElement

        Dim strParts() As String 'pole klíčů z cesty
        Dim strChildName As String
        Dim strHelpMsg As String

        ' Nastaví fokus na seznamu a zaktualizuje komponenty vstupní proměnné.

        Me.mblnKeyDown = False

        If Not mblnLoaded Then
            Exit Sub
        End If

        If IsNothing(blnViewByList) Then
            blnViewByList = False
        End If

        ' The child arrays and segment fields are reset first, so a path that fails to resolve
        ' leaves callers with no selection and SelChildrenCount 0.
        mstrChRefInDc = CType(mstrEmptyArr.Clone, String())
        mstrChDadPath = CType(mstrEmptyArr.Clone, String())
        mstrChildName = CType(mstrEmptyArr.Clone, String())
        mstrChldKeyDP = CType(mstrEmptyArr.Clone, String())
        mstrChdFrgnDP = CType(mstrEmptyArr.Clone, String())
        mstrChdFnDcNm = CType(mstrEmptyArr.Clone, String())

        mstrSegmDocName = ""
        mstrSegmDadPath = ""
        mstrFrgnDadPath = ""
        mstrFrgnDocName = ""
        mstrSKeyDadPath = ""
        mstrSegmRefInDc = ""
        mstrSegmentName = ""
        mblnAnyChild = False

        If mstrRefToStartShow <> "" Then
            Me.txtPath.Text = mstrRefToStartShow
            mstrRefToStartShow = ""
        End If

        If Me.txtPath.Text <> "" Then
            ' A six-character path starting with a digit is taken as an element id. For '123456'
            ' the element with id='123456' is looked up, and the path is rebuilt as its owner
            ' definition name followed by its reference inside the document.
            If Len(txtPath.Text) = 6 And RpTransfer.rpU.IsCharANumber(Strings.Left(Me.txtPath.Text, 1)) Then 'Hledané XDS id
                'Z XDS načíst cestu a nastavit zobrazení podle cesty
                objDefinitionNode = mobjComplXDS.selectSingleNode("//*[@id='" & Me.txtPath.Text & "']")
                If objDefinitionNode Is Nothing Then
                    strHelpMsg = "frmViewComplXDS"
                    MsgBox(RpTransfer.rpLang(strHelpMsg, 2, 1, 1, False, "", False), vbOKOnly, RpTransfer.rpData.Caption)
                    Exit Sub
                Else
                    Me.txtPath.Text = RpTransfer.rXdU.GetSegmentReferenceInDocument(objDefinitionNode)
                    Me.txtPath.Text = RpTransfer.rXdU.GetOwnerDefName(objDefinitionNode, "") & Me.txtPath.Text
                End If
            End If
        End If

        ' Search mode clamps the index into 0 to length - 1 before using it, which lets the arrow
        ' buttons step past either end.
        If blnViewByList And Me.mobjFoundList.length > 0 Then
            'Pokud bylo vyhledáváno, nastaví se cesta podle nalezeného prvku
            If Me.mlngFndItm < 0 Then Me.mlngFndItm = 0
            If Me.mlngFndItm >= Me.mobjFoundList.length Then _
            Me.mlngFndItm = Me.mobjFoundList.length - 1
            Me.txtPath.Text = RpTransfer.rXdU.GetSegmentReferenceInDocument(mobjFoundList(Me.mlngFndItm))
            Me.txtPath.Text = RpTransfer.rXdU.GetOwnerDefName(mobjFoundList(Me.mlngFndItm), "") & Me.txtPath.Text
        End If

        ' Appending '/' guarantees at least two parts, so strParts(1) exists. 'DOC' splits into
        ' 'DOC' and '', which selects the definition level. 'DOC/a' gives 'DOC', 'a' and ''.
        strParts = Split(CType(Me.txtPath.Text & "/", String), "/")

        Me.lstChildListSorted.Items.Clear()
        Me.lstChildListNotSorted.Items.Clear()
        ' An empty first key switches to the document list and hides cmdAllChildren; otherwise the
        ' button follows ShowAllBtn.
        If Trim(strParts(0)) = "" Then
            Me.txtPath.Text = ""
            Me.mblnDocList = True
            Me.cmdAllChildren.Visible = False
        Else
            Me.mblnDocList = False
            Me.cmdAllChildren.Visible = Me.mblnShowAllBtn
        End If

        If Me.mblnDocList Then
            ' Document names are listed first, then interface names, each with a ' >>>' marker;
            ' both lists receive identical items.
            For Each objFoundNode In Me.mobjComplXDS.selectNodes(RpTransfer.rXdU.XdsFinalDocRef & "/name")
                Me.lstChildListSorted.Items.Add(objFoundNode.text & " >>>")
                Me.lstChildListNotSorted.Items.Add(objFoundNode.text & " >>>")
            Next objFoundNode
            For Each objFoundNode In Me.mobjComplXDS.selectNodes("/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef/name")
                Me.lstChildListSorted.Items.Add(objFoundNode.text & " >>>")
                Me.lstChildListNotSorted.Items.Add(objFoundNode.text & " >>>")
            Next objFoundNode

            Me.txtProperties.Text = ""
        Else
            'Prvním klíčem cesty je uzel definice strParts(0)
            objDefinitionNode = RpTransfer.rXdU.GetDocElemByName(strParts(0), (Me.mobjComplXDS.documentElement), False, "")
            ' Lookup order: a document by name, then an interface with exactly that name. Last
            ' comes, only for a single-key path, the first document whose name starts with the
            ' key. Typing 'DO' alone could find 'DOC1', and the path is later replaced by that
            ' full name.
            If objDefinitionNode Is Nothing Then
                objDefinitionNode = Me.mobjComplXDS.selectSingleNode("/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef" & "[name='" & strParts(0) & "']")
                If objDefinitionNode Is Nothing Then
                    'Pokud nebylo nalezeno rozhraní, hledej dokument se stejným prefixem
                    If InStr(1, Me.txtPath.Text, "/", CompareMethod.Text) = 0 Then
                        objDefinitionNode = Me.mobjComplXDS.selectSingleNode(RpTransfer.rXdU.XdsFinalDocRef & "[starts-with(name," & "'" & strParts(0) & "')]")
                    End If

                    If objDefinitionNode Is Nothing Then
                        strHelpMsg = "frmViewComplXDS"
                        MsgBox(RpTransfer.rpLang(strHelpMsg, 2, 2, 1, False, "", False), vbOKOnly, RpTransfer.rpData.Caption)
                        Exit Sub
                    End If
                End If
            End If
            ' At definition level the children are the content areas. The properties are the
            ' definition's child elements other than the excluded ones, and the key dad path comes
            ' from pdk-dad-path. The segment name and reference stay empty, and no element child
            ' is recorded.
            If strParts(1) = "" Then
                objFoundNodes = objDefinitionNode.selectNodes("./content/area")
                objPropNodes = objDefinitionNode.selectNodes("./*[name()!='content' and name()!='cba' and name()!='admin-filter' and name()!='mapp-to-app' and name()!='mapp-to' and name()!='lang']")
                mstrSegmDocName = strParts(0)
                mstrSKeyDadPath = RpTransfer.rpU.GetAttribute(objDefinitionNode, "pdk-dad-path")
                Me.cmdAllChildren.Visible = False
            Else
                ' Below the definition, the rest of the path from its first '/' is converted to an
                ' XDS path, for example '/a/b' for 'DOC/a/b'. That node's named children are
                ' listed, and the same node then becomes the current segment.
                objFoundNodes = objDefinitionNode.selectNodes("./content" & RpTransfer.rXdU.ConvertReferenceToXDSPath(Mid(Me.txtPath.Text, InStr(1, Me.txtPath.Text, "/", CompareMethod.Text)), False, False) & "/*[@name]")
                'Dále se pracuje s uzlem nalezeného segmentu
                objDefinitionNode = objDefinitionNode.selectSingleNode("./content" & RpTransfer.rXdU.ConvertReferenceToXDSPath(Mid(Me.txtPath.Text, InStr(1, Me.txtPath.Text, "/", CompareMethod.Text)), False, False))
                If objDefinitionNode Is Nothing Then
                    strHelpMsg = "frmViewComplXDS"
                    MsgBox(RpTransfer.rpLang(strHelpMsg, 2, 3, 1, False, "", False), vbOKOnly, RpTransfer.rpData.Caption)
                    Exit Sub
                End If

                ' For a segment, the properties shown are its attributes.
                objPropNodes = objDefinitionNode.selectNodes("./@*")

                Dim strHelpArr() As String
                ' The foreign document name is item 1 of the source attribute split at ':'.
                strHelpArr = Split(RpTransfer.rpU.GetAttribute(objDefinitionNode, "source"), ":")

                    mstrSegmDocName = strParts(0)
                    mstrSegmDadPath = RpTransfer.rpU.GetAttribute(objDefinitionNode, "dad-path")
                    mstrFrgnDadPath = RpTransfer.rpU.GetAttribute(objDefinitionNode, "foreign-dad-path")
                    mstrFrgnDocName = RpTransfer.rpU.GetArrItemText(strHelpArr, 1)
                    mstrSKeyDadPath = RpTransfer.rpU.GetAttribute(objDefinitionNode, "key-dad-path")
                    mstrSegmRefInDc = Mid(Me.txtPath.Text, InStr(1, Me.txtPath.Text, "/", CompareMethod.Text))
                    ' The segment name is the last key: 'b' for 'DOC/a/b'.
                    mstrSegmentName = Split(Me.txtPath.Text, "/")(UBound(Split(Me.txtPath.Text, "/")))
            End If

            For Each objFoundNode In objFoundNodes
                strChildName = RpTransfer.rpU.GetAttribute(objFoundNode, "name")

                ' mapp-to-app children are labelled with their purpose, and mapp-to children with
                ' their node name. Navigation takes the text before the first space, so both lead
                ' to the node name.
                Select Case objFoundNode.nodeName
                    Case "mapp-to-app"
                        strChildName = "mapp-to-app " & RpTransfer.rpU.GetAttribute(objFoundNode, "purpose")
                    Case "mapp-to"
                        strChildName = "mapp-to"
                End Select
                ' Areas get ' >>' to mark that they can be opened, while other children end in a
                ' space. GoToChildByList and ToSuperior rely on the name being followed by a
                ' space.
                Me.lstChildListSorted.Items.Add(strChildName & IIf(objFoundNode.nodeName = "area", " >>", " "))
                Me.lstChildListNotSorted.Items.Add(strChildName + IIf(objFoundNode.nodeName = "area", " >>", " "))

                'pro každého potomka typu element se uloží jeho odkazy do polí
                If objFoundNode.nodeName = "element" Then
                    ' Only element children enter the arrays, one entry in each of the six per
                    ' child. The child reference is the segment reference plus '/' and the child
                    ' name, e.g. '/a/b/c'.
                    RpTransfer.rpU.AddStringToArray(Me.mstrChildName, strChildName, False, False, False)
                    RpTransfer.rpU.AddStringToArray(Me.mstrChRefInDc, mstrSegmRefInDc & "/" & strChildName, False, False, False)
                    RpTransfer.rpU.AddStringToArray(Me.mstrChDadPath, RpTransfer.rpU.GetAttribute(objFoundNode, "dad-path"), False, False, False)
                    RpTransfer.rpU.AddStringToArray(Me.mstrChldKeyDP, RpTransfer.rpU.GetAttribute(objFoundNode, "key-dad-path"), False, False, False)
                    RpTransfer.rpU.AddStringToArray(Me.mstrChdFrgnDP, RpTransfer.rpU.GetAttribute(objFoundNode, "foreign-dad-path"), False, False, False)
                    RpTransfer.rpU.AddStringToArray(Me.mstrChdFnDcNm, RpTransfer.rpU.SubstrBetween(RpTransfer.rpU.GetAttribute(objFoundNode, "source"), ":"), False, False, False)
                    Me.mblnAnyChild = True
                End If
            Next objFoundNode

            ' The properties box starts with the node name, then one line per property. Each
            ' property name is padded or cut to 16 characters, so 'id' is followed by spaces up to
            ' the sixteenth column, then ': ' and the value.
            Me.txtProperties.Text = objDefinitionNode.nodeName & vbCrLf
            For Each objTextNode In objPropNodes
                Me.txtProperties.Text = Me.txtProperties.Text & " - " & Strings.Left(objTextNode.nodeName & "                 ", 16) & ": " & objTextNode.text & vbCrLf
            Next objTextNode
            ' Each admin-filter child adds a header line, then its attributes indented one space
            ' more.
            For Each objChildNodesOfData In objDefinitionNode.selectNodes("admin-filter")
                Me.txtProperties.Text = Me.txtProperties.Text & " admin-filter   >> " & vbCrLf
                For Each objTextNode In objChildNodesOfData.selectNodes("./@*")
                    Me.txtProperties.Text = Me.txtProperties.Text & "  - " & Strings.Left(objTextNode.nodeName & "                 ", 16) & ": " & objTextNode.text & vbCrLf
                Next objTextNode
            Next objChildNodesOfData

            ' A select node also lists its option children as value and content pairs.
            If objDefinitionNode.nodeName = "select" Then
                objPropNodes = objDefinitionNode.selectNodes("./option")
                For Each objFoundNode In objPropNodes
                    Me.txtProperties.Text = Me.txtProperties.Text & vbCrLf & _
                                     "   <option value = " & _
                                     RpTransfer.rpU.GetAttribute(objFoundNode, "value") & _
                                     " > " & RpTransfer.rpU.GetAttribute(objFoundNode, "content") & _
                                     " </option>"
                Next objFoundNode
            End If

        End If

        ' The arrow buttons appear whenever the last search found something, in either mode. The
        ' counter shows only in search mode and is 1-based: the first of 3 hits shows 1, the
        ' localized separator, then 3.
        If Me.mobjFoundList.length = 0 Then
            Me.cmdTlBackward.Visible = False
            Me.cmdTlForward.Visible = False

        Else
            Me.cmdTlBackward.Visible = True
            Me.cmdTlForward.Visible = True
        End If
        If blnViewByList Then
            Me.lblFndCnt.Visible = True
            Me.lblFndCnt.Text = CStr(mlngFndItm + 1) & RpTransfer.rpLang("frmViewComplXDS", 2, 4, 1, False, "", False) & CStr(Me.mobjFoundList.length)
        Else
            Me.lblFndCnt.Visible = False
        End If

        ' A path without '/' is replaced by the found definition's name, which completes a typed
        ' prefix.
        If InStr(1, Me.txtPath.Text, "/", CompareMethod.Text) = 0 Then _
        Me.txtPath.Text = RpTransfer.rpU.GetChildNdText(objDefinitionNode, "name")

        'Zobrazit seznam podle stavu checkboxu
        Me.SetFocusOnChildList()

    End Sub

    '==============================================================================
    'Property RefToStartShow
    '==============================================================================
    Public Property RefToStartShow() As String
        Get
            RefToStartShow = mstrRefToStartShow
        End Get
        Set(ByVal Value As String)
            mstrRefToStartShow = Value
        End Set
    End Property

    '==============================================================================
    'Readonly property XDSLoaded
    '==============================================================================
    Public ReadOnly Property XDSLoaded() As Boolean
        Get
            XDSLoaded = mblnLoaded
        End Get
    End Property

    '==============================================================================
    'Readonly Property ComplXDS
    '==============================================================================
    Public ReadOnly Property ComplXDS() As MSXML2.DOMDocument60
        Get
            ComplXDS = mobjComplXDS
        End Get
    End Property

    '==============================================================================
    'Property VersionToXDSLoad Get/Let
    '==============================================================================
    Public Property VersionToXDSLoad() As String
        Get
            VersionToXDSLoad = mstrVersionToXDSLoad
        End Get
        Set(ByVal oNewValue As String)
            mstrVersionToXDSLoad = oNewValue
        End Set
    End Property

    '==============================================================================
    'Readonly Property VersionOfLoadedXDS
    '==============================================================================
    Public ReadOnly Property VersionOfLoadedXDS() As String
        Get
            VersionOfLoadedXDS = mstrVersionOfLoadedXDS
        End Get
    End Property

    '==============================================================================
    'Readonly Property VersDAD
    '==============================================================================
    Public ReadOnly Property VersDAD() As MSXML2.DOMDocument60
        Get
            VersDAD = mobjVersDAD
        End Get
    End Property

    '==============================================================================
    'Readonly Property SelSegmDocName
    '==============================================================================
    'jméno otevřeného dokumentu nebo rozhraní
    Public ReadOnly Property SelSegmDocName() As String
        Get
            SelSegmDocName = mstrSegmDocName
        End Get
    End Property

    '==============================================================================
    'Readonly property SelSegmDadPath
    '==============================================================================
    Public ReadOnly Property SelSegmDadPath() As String
        Get
            SelSegmDadPath = mstrSegmDadPath
        End Get
    End Property

    '==============================================================================
    'Readonly Property SelFrgnDadPath
    '==============================================================================
    Public ReadOnly Property SelFrgnDadPath() As String
        Get
            SelFrgnDadPath = mstrFrgnDadPath
        End Get
    End Property

    '==============================================================================
    'Readonly Property SelFrgnDocName
    '==============================================================================
    Public ReadOnly Property SelFrgnDocName() As String
        Get
            SelFrgnDocName = mstrFrgnDocName
        End Get
    End Property

    '==============================================================================
    'Readonly property SelSegmRefInDc
    '==============================================================================
    Public ReadOnly Property SelSegmRefInDc() As String
        Get
            SelSegmRefInDc = mstrSegmRefInDc
        End Get
    End Property

    '==============================================================================
    'Readonly Property SelSegmentName
    '==============================================================================
    Public ReadOnly Property SelSegmentName() As String
        Get
            SelSegmentName = mstrSegmentName
        End Get
    End Property

    '==============================================================================
    'Readonly Property SelChildrenCount
    '==============================================================================
    Public ReadOnly Property SelChildrenCount() As Short
        Get
            ' Counts the recorded element children: three children give UBound 2 and a result of
            ' 3. Without any element child the getter assigns nothing, so the Short default 0 is
            ' returned.
            If mblnAnyChild Then SelChildrenCount = UBound(mstrChRefInDc) + 1
        End Get
    End Property

    '==============================================================================
    'Readonly Property SetPrefix, the prefix is set if checkbox is TRUE <> 0
    '==============================================================================
    Public ReadOnly Property SetPrefix() As Boolean
        Get
            ' CBool of the check state is True for both Checked and Indeterminate, and False only
            ' for Unchecked.
            SetPrefix = CBool(Me.chkPrefix.CheckState)
        End Get
    End Property

    '==============================================================================
    'Readonly Property UseResultArray
    ' true, pokud jsou odkazovány všechny potomky vybrané oblasti,
    ' false pokud je použit jen vybraný objekt.
    '==============================================================================
    Public ReadOnly Property UseResultArray() As Boolean
        Get
            UseResultArray = Me.mblnUseAllCh
        End Get
    End Property

    '==============================================================================
    ' Readonly property AnyItemInResArray
    ' true pokud existuje alespoň jeden potomek typu element.
    '==============================================================================

    Public ReadOnly Property AnyItemInResArray() As Boolean
        Get
            AnyItemInResArray = mblnAnyChild
        End Get
    End Property

    '==============================================================================
    ' Property ShowAllBtn Get/Let
    '==============================================================================
    Public Property ShowAllBtn() As Boolean
        Get
            ShowAllBtn = mblnShowAllBtn
        End Get
        Set(ByVal Value As Boolean)
            mblnShowAllBtn = Value
        End Set
    End Property

    ''' <summary>
    ''' Focuses whichever list chkSort makes visible; any error from Focus is ignored.
    ''' </summary>
    Private Sub SetFocusOnChildList()
        'Nastaví focus na seznamu
        On Error Resume Next
        If Me.chkSort.CheckState = CheckState.Checked Then
            Me.lstChildListSorted.Focus()
        Else
            Me.lstChildListNotSorted.Focus()
        End If
        On Error GoTo 0
    End Sub

    Private Sub frmViewComplXDS_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        'Delete selected segment if references are not used; the variables with name of selected segment
        'are accessed from outside of the component.
        If Not mblnUseRefs Then
            ' Closing after cmdUseRef, cmdUseKeyRef or cmdAllChildren keeps the selection, because
            ' all three set mblnUseRefs.
            ClearSelSegment()
        End If
    End Sub

    ''' <summary>
    ''' Only the segment fields are emptied; the child arrays and mblnAnyChild keep the values of
    ''' the last view.
    ''' </summary>
    Private Sub ClearSelSegment()
        'The variables with name of selected segment
        'are accessed from outside of the component.
        mstrSegmDocName = ""
        mstrSegmDadPath = ""
        mstrFrgnDadPath = ""
        mstrFrgnDocName = ""
        mstrSKeyDadPath = ""
        mstrSegmRefInDc = ""
        mstrSegmentName = ""
    End Sub

    ''' <summary>
    ''' Both lists are filled identically. This handler only swaps which one is visible, then
    ''' rebuilds the view, which also moves focus to that list.
    ''' </summary>
    Private Sub chkSort_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkSort.CheckStateChanged
        'Nastaví se viditelnost seznamu seřazeného nebo neseřazeného
        If Me.chkSort.CheckState = CheckState.Checked Then
            Me.lstChildListSorted.Visible = True
            Me.lstChildListNotSorted.Visible = False
        Else
            Me.lstChildListSorted.Visible = False
            Me.lstChildListNotSorted.Visible = True
        End If
        SetViewByPath()
    End Sub

    ''' <summary>
    ''' A double-click right after a key press or a ToSuperior selection only clears mblnKeyDown;
    ''' otherwise it opens the selected entry.
    ''' </summary>
    Private Sub lstChildListNotSorted_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles lstChildListNotSorted.DoubleClick
        If Me.mblnKeyDown Then
            Me.mblnKeyDown = False
        Else
            GoToChildByList()
        End If
    End Sub

    Private Sub lstChildListNotSorted_KeyDown(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles lstChildListNotSorted.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' Any key on the list sets the flag that cancels the next double-click.
        Me.mblnKeyDown = True
    End Sub

    Private Sub lstChildListSorted_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles lstChildListSorted.DoubleClick
        If Me.mblnKeyDown Then
            Me.mblnKeyDown = False
        Else
            GoToChildByList()
        End If
    End Sub

    Private Sub lstChildListSorted_KeyDown(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles lstChildListSorted.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Me.mblnKeyDown = True
    End Sub

    Private Sub lstChildListNotSorted_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles lstChildListNotSorted.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter opens the selected entry, and Backspace goes up one key to the parent path.
        If KeyAscii = 13 Then  'Enter
            If Me.lstChildListNotSorted.SelectedIndex <> -1 Then
                Call GoToChildByList()
            End If
        ElseIf KeyAscii = 8 Then   'Backspace
            Call cmdTlToSuperior_Click(cmdTlToSuperior, New System.EventArgs())
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub lstChildListSorted_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles lstChildListSorted.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Same key handling as the unsorted list.
        If KeyAscii = 13 Then 'Enter
            If Me.lstChildListSorted.SelectedIndex <> -1 Then
                Call GoToChildByList()
            End If
        ElseIf KeyAscii = 8 Then   'Backspace
            Call cmdTlToSuperior_Click(cmdTlToSuperior, New System.EventArgs())
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub lstChildListSorted_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles lstChildListSorted.SelectedIndexChanged
    End Sub

    Private Sub lstChildListNotSorted_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles lstChildListNotSorted.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Appends the name of the entry selected in the visible list to the path, then redraws. The
    ''' name is the text before the first space: 'DOC &gt;&gt;&gt;' on the document list gives
    ''' 'DOC', and 'b &gt;&gt;' at 'DOC/a' gives 'DOC/a/b'. Nothing happens when no entry is
    ''' selected.
    ''' </summary>
    Private Sub GoToChildByList()

        If Me.chkSort.CheckState = CheckState.Checked Then
            If Me.lstChildListSorted.SelectedIndex < 0 Then Exit Sub
        ElseIf Me.lstChildListNotSorted.SelectedIndex < 0 Then
            Exit Sub
        End If

        If Me.chkSort.CheckState = CheckState.Checked Then
            If Me.txtPath.Text = "" Then
                Me.txtPath.Text = RpTransfer.rpU.SubstrBefore(Me.lstChildListSorted.Items(Me.lstChildListSorted.SelectedIndex), " ")
            Else
                Me.txtPath.Text = Me.txtPath.Text & "/" & RpTransfer.rpU.SubstrBefore(Me.lstChildListSorted.Items(Me.lstChildListSorted.SelectedIndex), " ")
            End If
        Else
            If Me.txtPath.Text = "" Then
                Me.txtPath.Text = RpTransfer.rpU.SubstrBefore(Me.lstChildListNotSorted.Items(Me.lstChildListNotSorted.SelectedIndex), " ")
            Else
                Me.txtPath.Text = Me.txtPath.Text & "/" & RpTransfer.rpU.SubstrBefore(Me.lstChildListNotSorted.Items(Me.lstChildListNotSorted.SelectedIndex), " ")
            End If
        End If
        SetViewByPath()

    End Sub

    Private Sub txtPath_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtPath.TextChanged
        ' When the checkbox is on, every change of the path is copied to the clipboard from its
        ' first '/'. This includes changes made by SetViewByPath. Any state other than Unchecked
        ' counts as on.
        If Me.chkCopyOnAnyChange.CheckState Then
            Call MakeACopy()
        End If
    End Sub

    Public Function SelChdRefInDoc(ByRef intIdx As Object) As String
        ' The SelChd* functions read the arrays filled by the last SetViewByPath. Valid indexes
        ' run from 0 to SelChildrenCount - 1, and the index is converted from Object at run time.
        SelChdRefInDoc = mstrChRefInDc(intIdx)
    End Function

    Public Function SelChdDadPath(ByRef intIdx As Object) As String
        SelChdDadPath = mstrChDadPath(intIdx)
    End Function

    Public Function SelChdName(ByRef intIdx As Object) As String
        SelChdName = mstrChildName(intIdx)
    End Function
    Public Function SelChdKeyDadPath(ByRef intIdx As Object) As String
        SelChdKeyDadPath = mstrChldKeyDP(intIdx)
    End Function

    Public Function SelChdFrgnDadPath(ByRef intIdx As Object) As String
        SelChdFrgnDadPath = mstrChdFrgnDP(intIdx)
    End Function

    Public Function SelChdFrgnDocName(ByRef intIdx As Object) As String
        SelChdFrgnDocName = mstrChdFnDcNm(intIdx)
    End Function

    Private Sub txtPath_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles txtPath.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter in the path box resolves the typed path, an XDS id or a document name prefix.
        If KeyAscii = 13 Then
            Call SetViewByPath()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Hides the form instead of closing it, so the loaded document and the selection stay readable
    ''' through the properties. It also clears mstrVersionToXDSLoad, so the next EnsureXDS without a
    ''' version compares the loaded version with the global selection.
    ''' </summary>
    Private Sub HideTheWindow(Optional ByVal blnUseRefs As Boolean = False, _
                              Optional ByVal blnUseAllCh As Boolean = False)

        If Not IsNothing(blnUseRefs) Then
            mblnUseRefs = blnUseRefs
        End If
        If Not IsNothing(blnUseAllCh) Then
            mblnUseAllCh = blnUseAllCh
        End If

        mstrVersionToXDSLoad = ""
        On Error Resume Next
        Me.Hide()
        On Error GoTo 0
    End Sub
End Class
