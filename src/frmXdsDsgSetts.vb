' Edits the designer's window and list settings, which are kept as attributes in an XML file,
' through a dialog form. On load, each label and control gets its caption from rpLang, and then
' ReadFile loads the file into the shared DOM and fills the controls from the attribute paths. On
' OK, ConfirmAndClose writes the control values back into the same DOM and saves it. The DOM must
' be loaded before any Get or Set helper is used, because they all work on its documentElement.
' All writes pass through SetStrSetting, which chooses between an attribute write and an
' element-text write by the shape of the path.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class frmXdsDsgSetts
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' One DOM instance lives as long as the form: ReadFile fills it and ConfirmAndClose edits and
    ''' saves it, so parts of the file that the form does not show are written back as they were
    ''' read.
    ''' </summary>
    Private mobjSettsDom As New MSXML2.DOMDocument60
    ''' <summary>
    ''' Both buttons clear this flag before hiding the form; no code in this class sets it to True.
    ''' </summary>
    Private mblnOpened As Boolean
    '== FORM EVENTY ==================================================================================================================================

    Private Sub frmXdsDsgSetts_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        '   Labely formuláře:
        txtSaveInterval.Text = rpLang("frmXdsDsgSetts", 51, 1, 1, False, "", False)

        ToolTip1.SetToolTip(txtSaveInterval, rpLang("frmXdsDsgSetts", 51, 2, 1, False, "", False))
        chkViewChgDefOnly.Text = rpLang("frmXdsDsgSetts", 51, 3, 1, False, "", False)
        chkViewChg.Text = rpLang("frmXdsDsgSetts", 51, 4, 1, False, "", False)
        chkViewFnd.Text = rpLang("frmXdsDsgSetts", 51, 5, 1, False, "", False)
        chkViewBkm.Text = rpLang("frmXdsDsgSetts", 51, 6, 1, False, "", False)
        chkViewChd.Text = rpLang("frmXdsDsgSetts", 51, 7, 1, False, "", False)
        chkViewSbl.Text = rpLang("frmXdsDsgSetts", 51, 8, 1, False, "", False)
        ' These text boxes get a caption here, but ReadFile replaces it with the stored number
        ' once the file loads.
        txtSzsChdHeight.Text = rpLang("frmXdsDsgSetts", 51, 9, 1, False, "", False)
        txtSzsListsWidth.Text = rpLang("frmXdsDsgSetts", 51, 10, 1, False, "", False)
        txtSzsWinPaddBtm.Text = rpLang("frmXdsDsgSetts", 51, 11, 1, False, "", False)
        txtSzsWinPaddRght.Text = rpLang("frmXdsDsgSetts", 51, 12, 1, False, "", False)
        cmdCancel.Text = rpLang("frmXdsDsgSetts", 51, 13, 1, False, "", False)  '"Storno"
        cmdOk.Text = rpLang("frmXdsDsgSetts", 51, 14, 1, False, "", False)     '"OK"

        lblSaveInterval.Text = rpLang("frmXdsDsgSetts", 51, 15, 1, False, "", False)
        lblBCaption.Text = rpLang("frmXdsDsgSetts", 51, 16, 1, False, "", False)
        lblSzsChdHeight.Text = rpLang("frmXdsDsgSetts", 51, 17, 1, False, "", False)
        lblSzsListsWidth.Text = rpLang("frmXdsDsgSetts", 51, 18, 1, False, "", False)
        lblSzsWinPaddBtm.Text = rpLang("frmXdsDsgSetts", 51, 19, 1, False, "", False)
        lblSzsWinPaddRght.Text = rpLang("frmXdsDsgSetts", 51, 20, 1, False, "", False)
        ' Item 24 is used out of sequence for the frames-margin label, so the item numbers do not
        ' follow the order of the controls.
        lblSzsFrmsMrgn.Text = rpLang("frmXdsDsgSetts", 51, 24, 1, False, "", False)

        lblACaption.Text = rpLang("frmXdsDsgSetts", 51, 21, 1, False, "", False)
        lblMainCaption.Text = rpLang("frmXdsDsgSetts", 51, 22, 1, False, "", False)

        Me.Text = rpLang("frmXdsDsgSetts", 51, 23, 1, False, "", False)

        ' If the file cannot be loaded, LoadSettFile has already shown its message, and the form
        ' closes during Load instead of appearing with empty fields.
        If ReadFile = False Then Me.Close()

    End Sub
    '== FUNKCE =======================================================================================================================================

    Private Function ConfirmAndClose() As Boolean


        '   VLASTNOSTI TVŮRCE XDS
        '/////////////////////////

        '   Velikosti okna a jeho částí:
        SetIntSetting("window/sizes/@padd-bottom", GetIntWidthFrom(txtSzsWinPaddBtm))
        ' Each size passes through GetIntWidthFrom, which caps it at 2000, so an entry of 5000 is
        ' stored as 2000.
        SetIntSetting("window/sizes/@padd-right", GetIntWidthFrom(txtSzsWinPaddRght))
        SetIntSetting("window/sizes/@frames-margin", GetIntWidthFrom(txtSzsFrmsMrgn))
        SetIntSetting("window/sizes/@lists-width", GetIntWidthFrom(txtSzsListsWidth))
        SetIntSetting("window/sizes/@child-list-height", GetIntWidthFrom(txtSzsChdHeight))


        '   Výchozí zobrazení seznamů:
        '   --------------------------

        '   Definice:
        SetBlnSetting("window/other/@only-def-chngs", CBool(chkViewChgDefOnly.CheckState))

        '   Záložky:
        SetBlnSetting("window/lists-display/@bookmarks", CBool(chkViewBkm.CheckState))

        '   Potomci:
        SetBlnSetting("window/lists-display/@children", CBool(chkViewChd.CheckState))

        '   Sourozenci:
        SetBlnSetting("window/lists-display/@siblings", CBool(chkViewSbl.CheckState))

        '   Měněný:
        SetBlnSetting("window/lists-display/@changed", CBool(chkViewChg.CheckState))

        '   Nalezení:
        SetBlnSetting("window/lists-display/@found", CBool(chkViewFnd.CheckState))

        '   interval autuložení
        SetIntSetting("other/@save-interval", rpU.ConvertToInt((txtSaveInterval.Text)))


        '   panel design: levá/pravá strana
        SetIntSetting("window/lists-display/@panel", cmbPanels.SelectedIndex)

        ' Everything above only changes the in-memory DOM. The file on disk changes only if this
        ' save succeeds, and its result decides whether OK hides the form.
        Return SaveSettFile()
    End Function

    ''' <summary>
    ''' Returns False without touching any control when the file cannot be loaded. Otherwise it
    ''' copies every setting that ConfirmAndClose writes into its control.
    ''' </summary>
    Private Function ReadFile() As Boolean


        If Not LoadSettFile() Then
            Return False
        End If

        '   VLASTNOSTI TVŮRCE XDS
        '/////////////////////////

        '   Velikosti okna a jeho částí:
        txtSzsWinPaddRght.Text = GetIntSetting("window/sizes/@padd-right")
        txtSzsWinPaddBtm.Text = GetIntSetting("window/sizes/@padd-bottom")
        txtSzsFrmsMrgn.Text = GetIntSetting("window/sizes/@frames-margin")
        txtSzsListsWidth.Text = GetIntSetting("window/sizes/@lists-width")
        txtSzsChdHeight.Text = GetIntSetting("window/sizes/@child-list-height")

        '   Výchozí zobrazení seznamů:
        '   --------------------------

        '   Definice:
        chkViewChgDefOnly.CheckState = VB.IIf(GetBlnSetting("window/other/@only-def-chngs") = True, 1, 0)

        '   Záložky:
        chkViewBkm.CheckState = VB.IIf(GetBlnSetting("window/lists-display/@bookmarks") = True, 1, 0)

        '   Potomci:
        chkViewChd.CheckState = VB.IIf(GetBlnSetting("window/lists-display/@children") = True, 1, 0)

        '   Sourozenci:
        chkViewSbl.CheckState = VB.IIf(GetBlnSetting("window/lists-display/@siblings") = True, 1, 0)

        '   Měněný:
        chkViewChg.CheckState = VB.IIf(GetBlnSetting("window/lists-display/@changed") = True, 1, 0)

        '   Nalezení:
        chkViewFnd.CheckState = VB.IIf(GetBlnSetting("window/lists-display/@found") = True, 1, 0)

        '   panel design: levá/pravá strana
        cmbPanels.SelectedIndex = GetIntSetting("window/lists-display/@panel")

        '   interval auto-ukládání
        txtSaveInterval.Text = GetIntSetting("other/@save-interval")
        Return True
    End Function

    ''' <summary>
    ''' Keeps only the digits of the box text, converts them to a Short and caps the result at 2000;
    ''' no lower bound is applied here.
    ''' </summary>
    Private Function GetIntWidthFrom(ByRef txtBox As System.Windows.Forms.TextBox) As Short

        '   testuje textObject a vrací validní zadanou hodnotu:
        GetIntWidthFrom = rpU.ConvertToInt(rpU.SelectOnlyDigits((txtBox.Text), False, False, False))

        '   nelze zadat širší záhlaví než 2000 bodů
        If GetIntWidthFrom > 2000 Then
            GetIntWidthFrom = 2000
        End If

        '   funkce vrací povolený zápis:


    End Function 'GetIntWidthFrom

    Private Function LoadSettFile() As Boolean


        ' With synchronous loading, load returns only after parsing has finished, so its result
        ' can be tested straight away.
        mobjSettsDom.async = False
        If Not (mobjSettsDom.load(SettsDestin)) Then

            MsgBox(rpLang("frmXdsDsgSetts", 1, 1, 1, False, "", False) & vbCrLf & SettsDestin, MsgBoxStyle.OkOnly, rpData.Caption)
            ' Leaving here returns the default False, which makes ReadFile fail and Load close the
            ' form.
            Exit Function
        End If

        Return True
    End Function

    Private Function SaveSettFile() As Boolean

        ' Any error raised by save jumps to the handler, which reports the path and the error text
        ' and then falls out of the function, returning False.
        On Error GoTo chyba

        mobjSettsDom.save(SettsDestin)

        ' Returning here skips the handler code below the label.
        Return True

chyba:
        MsgBox(rpLang("frmXdsDsgSetts", 1, 2, 1, False, "", False) & vbCrLf & SettsDestin & vbCrLf & Err.Description, MsgBoxStyle.OkOnly, rpData.Caption)
        Exit Function

    End Function

    Private Function GetBlnSetting(ByRef strRef As String) As Boolean
        ' Reads the text of the node at the path, relative to the root element, and converts it
        ' with rpU.ConvertToBoolean.
        Return rpU.ConvertToBoolean(rpU.GetChildNdText(mobjSettsDom.documentElement, strRef))
    End Function

    Private Function GetIntSetting(ByRef strRef As String) As Short
        ' Same lookup as GetBlnSetting, but the text is converted to a Short by rpU.ConvertToInt.
        Return rpU.ConvertToInt(rpU.GetChildNdText(mobjSettsDom.documentElement, strRef))
    End Function

    Private Sub SetBlnSetting(ByRef strRef As String, ByRef blnValue As Boolean)

        ' Booleans are stored as the lowercase text "true" or "false".
        SetStrSetting(strRef, VB.IIf(blnValue = True, "true", "false"))
    End Sub

    Private Sub SetIntSetting(ByRef strRef As String, ByRef intValue As Short)

        SetStrSetting(strRef, CStr(intValue))
    End Sub

    Private Sub SetStrSetting(ByRef strRef As String, ByRef strValue As String)

        Dim arrApPath As String() 'pomocná proměnná
        '   strRef je uveden jako:
        '   set/def/name/@attr  ... nejkratší možný zápis:  @attr

        '   STR:      set/def/name/@attr
        '    +"/@"
        '   ARR:  set/def/name , attr , ""

        arrApPath = Split(strRef & "/@", "/@")

        ' Example: "window/sizes/@padd-right" plus "/@" splits into "window/sizes", "padd-right"
        ' and "", so the attribute branch sets padd-right on window/sizes. A path without "/@",
        ' such as "a/b", splits into "a/b" and "", and takes the element-text branch.
        If arrApPath(1) = "" Then
            rpU.SetChildNdText(mobjSettsDom.documentElement, strRef, strValue)
        Else
            rpU.SetChildNdAttr(mobjSettsDom.documentElement, arrApPath(0), arrApPath(1), strValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilt on every access by joining three rpSettings values with backslashes. Loading, saving
    ''' and both error messages all use it.
    ''' </summary>
    Private ReadOnly Property SettsDestin() As String
        Get
            Return rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & rpSettings.System_Renamed.SfXdsDesigner & "\" & rpSettings.System_Renamed.FlSystemXdsDesignSetts
        End Get
    End Property

    '== KONTROLY =====================================================================================================================================

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        If Not ConfirmAndClose() Then Exit Sub 'pokud včas uzavření okna nezdaří, neuzavírá se

        ' Hide rather than Close keeps this form instance and its loaded DOM in memory.
        mblnOpened = False
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Cancel hides the form without saving. Since control values reach the DOM only in
        ' ConfirmAndClose, the file stays unchanged.
        mblnOpened = False
        Dim Cancel As Object = Nothing
        Me.Hide()
    End Sub
End Class
