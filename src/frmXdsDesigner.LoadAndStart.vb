' Sets up the XDS designer form at startup: it fills every caption, menu text and tooltip from the
' rpLang text table, then, when mblnLoading is set, hands off to StartDesigner. StartDesigner is
' reached from both the Load and Activated handlers. It creates a new CblvDesignXDS, resets the
' per-session fields, fills the arrays of recent-file menu items through PaintMenuMainOpen, and
' runs InitWork. Only if InitWork succeeds does it go on to SetStartView and the two timeouts.
' NavigateTo is the public entry point for jumping to an XDS reference, and it relies on the
' mobjDsg object that StartDesigner creates.
#Region "Option Declarations"

Option Strict On
Option Explicit On

#End Region

Partial Friend Class frmXdsDesigner
    Inherits System.Windows.Forms.Form
    
    ''' <summary>
    ''' Every localized text on the form is fetched through rpLang with the same argument shape: the
    ''' form name, a group number (51 for controls and menus, 52 for toolbar buttons), an entry
    ''' index and a sub-index. Only the two starting-specification boxes get fixed literals instead.
    ''' </summary>
    Private Sub frmXdsDesigner_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        
        ' The main form's flag is raised on every Load, before any text is set and whether or not
        ' a designer start follows.
        frmMain.XdsDsgOpened = True
        ' When the form loads without a pending start, LoadingStatus is still switched on here;
        ' StartDesigner switches it on itself in the other case.
        If Not mblnLoading Then
            LoadingStatus = True
        End If
        ToolTip1.SetToolTip(pctPropHelpRef, rpLang("frmXdsDesigner", 51, 1, 1, False, "", False))
        ToolTip1.SetToolTip(imgItemHelp, rpLang("frmXdsDesigner", 51, 2, 1, False, "", False))
        lblAddSibling.Text = rpLang("frmXdsDesigner", 51, 3, 1, False, "", False)
        ToolTip1.SetToolTip(lblAddSibling, rpLang("frmXdsDesigner", 51, 4, 1, False, "", False))
        lblAddChild.Text = rpLang("frmXdsDesigner", 51, 5, 1, False, "", False)
        ToolTip1.SetToolTip(lblAddChild, rpLang("frmXdsDesigner", 51, 6, 1, False, "", False))
        lblAddItem.Text = rpLang("frmXdsDesigner", 51, 7, 1, False, "", False)
        ToolTip1.SetToolTip(lblAddItem, rpLang("frmXdsDesigner", 51, 8, 1, False, "", False))
        lblRemoveItem.Text = rpLang("frmXdsDesigner", 51, 9, 1, False, "", False)
        ToolTip1.SetToolTip(lblRemoveItem, rpLang("frmXdsDesigner", 51, 10, 1, False, "", False))
        ToolTip1.SetToolTip(lstSblList, rpLang("frmXdsDesigner", 51, 12, 1, False, "", False))
        cmiSegmentsInsert.Text = rpLang("frmXdsDesigner", 51, 13, 1, False, "", False)
        cmiSegmentsBook.Text = rpLang("frmXdsDesigner", 51, 14, 1, False, "", False)
        cmiSegmentsBookAll.Text = rpLang("frmXdsDesigner", 51, 15, 1, False, "", False)
        cmiSegmentsMoveTo.Text = rpLang("frmXdsDesigner", 51, 16, 1, False, "", False)
        cmiSegmentsMoveToLabel.Text = rpLang("frmXdsDesigner", 51, 17, 1, False, "", False)
        cmiSegmentsDuplicate.Text = rpLang("frmXdsDesigner", 51, 18, 1, False, "", False)
        ' Copy, Cut and Paste reuse entry 18, which also labels Duplicate, with sub-indices 2, 3
        ' and 4. The same pattern gives the second variants of entries 87 and 92 further down.
        cmiSegmentsCopy.Text = rpLang("frmXdsDesigner", 51, 18, 2, False, "", False)
        cmiSegmentsCut.Text = rpLang("frmXdsDesigner", 51, 18, 3, False, "", False)
        cmiSegmentsPaste.Text = rpLang("frmXdsDesigner", 51, 18, 4, False, "", False)
        cmiSegmentsRemove.Text = rpLang("frmXdsDesigner", 51, 19, 1, False, "", False)
        cmiSegmentsRemoveAll.Text = rpLang("frmXdsDesigner", 51, 20, 1, False, "", False)
        ToolTip1.SetToolTip(lstChgList, rpLang("frmXdsDesigner", 51, 22, 1, False, "", False))
        ToolTip1.SetToolTip(lstFndList, rpLang("frmXdsDesigner", 51, 23, 1, False, "", False))
        ToolTip1.SetToolTip(lstBkmList, rpLang("frmXdsDesigner", 51, 25, 1, False, "", False))
        cmiBookmarksCut.Text = rpLang("frmXdsDesigner", 51, 26, 1, False, "", False)
        cmiBookmarksCopy.Text = rpLang("frmXdsDesigner", 51, 27, 1, False, "", False)
        cmiBookmarksCutAll.Text = rpLang("frmXdsDesigner", 51, 28, 1, False, "", False)
        cmiBookmarksCopyAll.Text = rpLang("frmXdsDesigner", 51, 29, 1, False, "", False)
        cmiBookmarksRemove.Text = rpLang("frmXdsDesigner", 51, 30, 1, False, "", False)
        cmiBookmarksRemoveAll.Text = rpLang("frmXdsDesigner", 51, 31, 1, False, "", False)
        ToolTip1.SetToolTip(lblActDefRef, rpLang("frmXdsDesigner", 51, 32, 1, False, "", False))
        ToolTip1.SetToolTip(lblDsgSetRef, rpLang("frmXdsDesigner", 51, 33, 1, False, "", False))
        ToolTip1.SetToolTip(lstChdList, rpLang("frmXdsDesigner", 51, 35, 1, False, "", False))
        ToolTip1.SetToolTip(imgViewInCompl, rpLang("frmXdsDesigner", 51, 38, 1, False, "", False))
        ToolTip1.SetToolTip(imgPropGoToRef, rpLang("frmXdsDesigner", 51, 39, 1, False, "", False))
        ToolTip1.SetToolTip(imgAddSibling, rpLang("frmXdsDesigner", 51, 40, 1, False, "", False))
        ToolTip1.SetToolTip(imgAddChild, rpLang("frmXdsDesigner", 51, 41, 1, False, "", False))
        ToolTip1.SetToolTip(imgAddItem, rpLang("frmXdsDesigner", 51, 42, 1, False, "", False))
        ToolTip1.SetToolTip(imgRemovItem, rpLang("frmXdsDesigner", 51, 43, 1, False, "", False))
        ToolTip1.SetToolTip(txtFndXPath, rpLang("frmXdsDesigner", 51, 44, 1, False, "", False))
        ToolTip1.SetToolTip(chkFndInDef, rpLang("frmXdsDesigner", 51, 45, 1, False, "", False))
        ToolTip1.SetToolTip(imgFndExtend, rpLang("frmXdsDesigner", 51, 46, 1, False, "", False))
        ToolTip1.SetToolTip(imgFndReplace, rpLang("frmXdsDesigner", 51, 47, 1, False, "", False))
        ToolTip1.SetToolTip(imgFndGo, rpLang("frmXdsDesigner", 51, 48, 1, False, "", False))
        lblTop.Text = rpLang("frmXdsDesigner", 51, 49, 1, False, "", False)
        lblSblCaption.Text = rpLang("frmXdsDesigner", 51, 50, 1, False, "", False)
        chkChgDefsOnly.Text = rpLang("frmXdsDesigner", 51, 51, 1, False, "", False)
        lblChgCaption.Text = rpLang("frmXdsDesigner", 51, 52, 1, False, "", False)
        lblFnd3.Text = rpLang("frmXdsDesigner", 51, 53, 1, False, "", False)
        lblFnd2.Text = rpLang("frmXdsDesigner", 51, 54, 1, False, "", False)
        lblFndCaption.Text = rpLang("frmXdsDesigner", 51, 55, 1, False, "", False)
        lblBkmCaption.Text = rpLang("frmXdsDesigner", 51, 56, 1, False, "", False)
        lblParentCaption.Text = rpLang("frmXdsDesigner", 51, 57, 1, False, "", False)
        ' These two boxes get a fixed placeholder text rather than a localized one, so they read
        ' the same in every language until a definition fills them.
        txtSegmentRef.Text = "starting-specification"
        txtSegmentDescr.Text = "starting-specification"
        lblDescrCapt.Text = rpLang("frmXdsDesigner", 51, 58, 1, False, "", False)
        lblRefCapt.Text = rpLang("frmXdsDesigner", 51, 59, 1, False, "", False)
        lblChdCaption.Text = rpLang("frmXdsDesigner", 51, 60, 1, False, "", False)
        txtQkoItemDescr.Text = rpLang("frmXdsDesigner", 51, 61, 1, False, "", False)
        mnuMain.Text = rpLang("frmXdsDesigner", 51, 62, 1, False, "", False)
        mnuMainFile.Text = rpLang("frmXdsDesigner", 51, 63, 1, False, "", False)
        mniMainFileNew.Text = rpLang("frmXdsDesigner", 51, 64, 1, False, "", False)
        mniMainFileNewSet.Text = rpLang("frmXdsDesigner", 51, 65, 1, False, "", False)
        mniMainFileNewXds.Text = rpLang("frmXdsDesigner", 51, 66, 1, False, "", False)
        mniMainFileNewAction.Text = rpLang("frmXdsDesigner", 51, 67, 1, False, "", False)
        mniMainFileOpen.Text = rpLang("frmXdsDesigner", 51, 68, 1, False, "", False)
        mniMainFileOpenWizard.Text = rpLang("frmXdsDesigner", 51, 69, 1, False, "", False)
        mniMainFileOpenXds.Text = rpLang("frmXdsDesigner", 51, 70, 1, False, "", False)
        mniMainFileOpenRestore.Text = rpLang("frmXdsDesigner", 51, 71, 1, False, "", False)
        mniMainFileOpenAction.Text = rpLang("frmXdsDesigner", 51, 72, 1, False, "", False)
        mniMainFileSave.Text = rpLang("frmXdsDesigner", 51, 73, 1, False, "", False)
        mniMainFileSaveSet.Text = rpLang("frmXdsDesigner", 51, 74, 1, False, "", False)
        mniMainFileSaveXds.Text = rpLang("frmXdsDesigner", 51, 75, 1, False, "", False)
        mniMainFileSaveAllXds.Text = rpLang("frmXdsDesigner", 51, 76, 1, False, "", False)
        mniMainFileCancel.Text = rpLang("frmXdsDesigner", 51, 77, 1, False, "", False)
        mniMainFileStandby.Text = rpLang("frmXdsDesigner", 51, 78, 1, False, "", False)
        mnuMainIns.Text = rpLang("frmXdsDesigner", 51, 79, 1, False, "", False)
        mniMainInsTemp.Text = rpLang("frmXdsDesigner", 51, 80, 1, False, "", False)
        mniMainInsTempElement.Text = rpLang("frmXdsDesigner", 51, 81, 1, False, "", False)
        mniMainInsTempArea.Text = rpLang("frmXdsDesigner", 51, 82, 1, False, "", False)
        mniMainInsTempDocument.Text = rpLang("frmXdsDesigner", 51, 83, 1, False, "", False)
        mniMainInsDef.Text = rpLang("frmXdsDesigner", 51, 84, 1, False, "", False)
        mniMainInsDefGroup.Text = rpLang("frmXdsDesigner", 51, 85, 1, False, "", False)
        mniMainInsDefDocument.Text = rpLang("frmXdsDesigner", 51, 86, 1, False, "", False)
        mniMainInsDefInterface.Text = rpLang("frmXdsDesigner", 51, 87, 1, False, "", False)
        mniMainInsServiceNd.Text = rpLang("frmXdsDesigner", 51, 87, 2, False, "", False)
        mniMainInsSibling.Text = rpLang("frmXdsDesigner", 51, 88, 1, False, "", False)
        mniMainInsChild.Text = rpLang("frmXdsDesigner", 51, 89, 1, False, "", False)
        mnuMainTools.Text = rpLang("frmXdsDesigner", 51, 90, 1, False, "", False)
        mniMainToolsRun.Text = rpLang("frmXdsDesigner", 51, 91, 1, False, "", False)
        mniMainToolsErrors.Text = rpLang("frmXdsDesigner", 51, 92, 1, False, "", False)
        mniMainToolsTransmisMapp.Text = rpLang("frmXdsDesigner", 51, 92, 2, False, "", False)
        mniMainToolsAnalyse.Text = rpLang("frmXdsDesigner", 51, 93, 1, False, "", False)
        mniMainToolsSettings.Text = rpLang("frmXdsDesigner", 51, 94, 1, False, "", False)
        mnuMainHelp.Text = rpLang("frmXdsDesigner", 51, 95, 1, False, "", False)
        mniMainHelpContext.Text = rpLang("frmXdsDesigner", 51, 96, 1, False, "", False)
        mnuMainHelpAbout.Text = rpLang("frmXdsDesigner", 51, 97, 1, False, "", False)
        tsmMainSaveXds.Text = rpLang("frmXdsDesigner", 51, 98, 1, False, "", False)
        tsmMainSaveAllXds.Text = rpLang("frmXdsDesigner", 51, 99, 1, False, "", False)
        lblLoading.Text = rpLang("frmXdsDesigner", 51, 100, 1, False, "", False)
        lblAlert.Text = rpLang("frmXdsDesigner", 51, 101, 1, False, "", False)
        txtAddLabel.Text = rpLang("frmXdsDesigner", 51, 102, 1, False, "", False)
        txtAddName.Text = rpLang("frmXdsDesigner", 51, 103, 1, False, "", False)
        cmdAddCancel.Text = rpLang("frmXdsDesigner", 51, 104, 1, False, "", False)
        cmdAddInsert.Text = rpLang("frmXdsDesigner", 51, 105, 1, False, "", False)
        cmdAddAppend.Text = rpLang("frmXdsDesigner", 51, 106, 1, False, "", False)
        lblAddTitle.Text = rpLang("frmXdsDesigner", 51, 107, 1, False, "", False)
        lblAddType.Text = rpLang("frmXdsDesigner", 51, 108, 1, False, "", False)
        lblAddDelim.Text = rpLang("frmXdsDesigner", 51, 109, 1, False, "", False)
        lblAddLabel.Text = rpLang("frmXdsDesigner", 51, 110, 1, False, "", False)
        lblAddName.Text = rpLang("frmXdsDesigner", 51, 111, 1, False, "", False)
        mniMainClose.Text = rpLang("frmXdsDesigner", 51, 112, 1, False, "", False)
        ' The form's own title comes from the last entry read from group 51, after all control
        ' texts are in place.
        Me.Text = rpLang("frmXdsDesigner", 51, 113, 1, False, "", False)
        ' Toolbar buttons take their tooltips from group 52 through ToolTipText, not through
        ' ToolTip1, because they are ToolStrip items rather than controls.
        tsbMainAnalyse.ToolTipText = rpLang("frmXdsDesigner", 52, 1, 1, False, "", False)
        tsbMainBackward.ToolTipText = rpLang("frmXdsDesigner", 52, 2, 1, False, "", False)
        tsbMainErrors.ToolTipText = rpLang("frmXdsDesigner", 52, 3, 1, False, "", False)
        tsbMainForward.ToolTipText = rpLang("frmXdsDesigner", 52, 4, 1, False, "", False)
        tsbMainHelp.ToolTipText = rpLang("frmXdsDesigner", 52, 5, 1, False, "", False)
        tsbMainOpen.ToolTipText = rpLang("frmXdsDesigner", 52, 6, 1, False, "", False)
        tsbMainRedo.ToolTipText = rpLang("frmXdsDesigner", 52, 7, 1, False, "", False)
        tsbMainRun.ToolTipText = rpLang("frmXdsDesigner", 52, 8, 1, False, "", False)
        tsbMainSave.ToolTipText = rpLang("frmXdsDesigner", 52, 9, 1, False, "", False)
        tsbMainStandby.ToolTipText = rpLang("frmXdsDesigner", 52, 10, 1, False, "", False)
        tsbMainTosuperior.ToolTipText = rpLang("frmXdsDesigner", 52, 11, 1, False, "", False)
        tsbMainUndo.ToolTipText = rpLang("frmXdsDesigner", 52, 12, 1, False, "", False)
        tsbMainGoToRef.ToolTipText = rpLang("frmXdsDesigner", 52, 13, 1, False, "", False)
        tsbMainCloned.ToolTipText = rpLang("frmXdsDesigner", 52, 14, 1, False, "", False)
        
        ' The designer start runs only after all texts are set, so any caption StartDesigner or
        ' InitWork reads or shows is already localized.
        If mblnLoading Then
            
            ' inizializza la maschera e visualizza la Definizione Task richiesto
            ' --------------------------------------------------------------------
            StartDesigner()
        End If
        
    End Sub
    ''' <summary>
    ''' Activated applies the same mblnLoading test as Load. StartDesigner does not clear
    ''' mblnLoading itself, so each activation while the flag is still set starts the designer again
    ''' from scratch.
    ''' </summary>
    Private Sub frmXdsDesigner_Activated(eventSender As Object, eventArgs As EventArgs) Handles Me.Activated
        
        If mblnLoading Then
            
            ' inizializza la maschera e visualizza la Definizione Task richiesto
            ' --------------------------------------------------------------------
            StartDesigner()
        End If
        
    End Sub
    ''' <summary>
    ''' The order matters here. The fields are reset and LoadingStatus is raised before the first
    ''' repaint. The menu arrays are filled before InitWork. If InitWork returns False the method
    ''' exits at once, so SetStartView, the skip-file reset and both timeouts are never reached and
    ''' LoadingStatus is left raised by this method.
    ''' </summary>
    Private Sub StartDesigner()
        
        ' inizializza la maschera e visualizza la Definizione Task richiesto
        ' --------------------------------------------------------------------
        
        mobjDsg = New CblvDesignXDS
        mblnSkipFileCheck = False
        mblnWaitForXLoad = False
        mobjPropsTipElm = Nothing
        ' Clearing this flag makes PaintMenuMainOpen rebuild the recent-file arrays on every start
        ' instead of skipping them after the first run.
        mblnOpenArrayReady = False
        ' The literal "none" stands for "no definition type seen yet" rather than an empty string,
        ' so the first real type always differs from it.
        mstrLastDefTyp = "none"
        mstrLastHlpNdNm = ""
        mblnQkoVsble = False
        
        ' Raising the loading state before Refresh and DoEvents lets the form paint in its loading
        ' look before the long initialization starts.
        LoadingStatus = True
        
        'ADD 3.61.01 - Al refresh, necessario perchè durante il caricamento temporaneo
        '            di nuovi flm riattiva la maschera e lancia nuovamente il load!
        mlngLastRfr = 0
        'END ADD 3.61.01
        
        Me.Refresh()
        ' DoEvents processes the queued window messages, so painting happens now. Other events on
        ' this form, such as Activated, can also run at this point, before InitWork.
        System.Windows.Forms.Application.DoEvents()
        
        ' riempiamo gli array dei menu apri ultimi xds
        PaintMenuMainOpen()
        
        ' inizializza la maschera e visualizza la Definizione Task richiesto
        ' --------------------------------------------------------------------
        If Not InitWork() Then Exit Sub
        
        ' prepara la struttura e politiche della maschera
        ' -------------------------------------------------------------------
        SetStartView()
        ' Cleared a second time so that, whatever InitWork and SetStartView left in it, startup
        ' ends with the file check not skipped.
        mblnSkipFileCheck = False
        
        ' The two timeouts, identifiers 4 and 7 with the same remaining arguments, are armed only
        ' after a successful InitWork and SetStartView, never on the early-exit path.
        SetTimeout(4, 1, -1)
        SetTimeout(7, 1, -1)
        
    End Sub
    ''' <summary>
    ''' Pairs each of the eight recent-file menu items with the toolstrip item of the same index, 0
    ''' through 7. Code that fills or reads entry n in one array can then do the same to entry n in
    ''' the other. The ready flag makes this run at most once per StartDesigner call.
    ''' </summary>
    Private Sub PaintMenuMainOpen()
        
        ' riempie gli array dei menu apri ultimi xds
        ' -------------------------------------------------------------------
        
        ' Exit Se è già stato fatto
        If mblnOpenArrayReady Then Exit Sub
        
        ' These slots are filled directly, so mmniMainFileOpenXds must already be sized to hold
        ' indices 0 to 7; a shorter array would throw here.
        mmniMainFileOpenXds(0) = Me.mniMainFileOpenXds00
        mmniMainFileOpenXds(1) = Me.mniMainFileOpenXds01
        mmniMainFileOpenXds(2) = Me.mniMainFileOpenXds02
        mmniMainFileOpenXds(3) = Me.mniMainFileOpenXds03
        mmniMainFileOpenXds(4) = Me.mniMainFileOpenXds04
        mmniMainFileOpenXds(5) = Me.mniMainFileOpenXds05
        mmniMainFileOpenXds(6) = Me.mniMainFileOpenXds06
        mmniMainFileOpenXds(7) = Me.mniMainFileOpenXds07
        
        ' This array has the same indexing as mmniMainFileOpenXds above. For example, slot 3 holds
        ' tsmMainOpenXds03 in this array and mniMainFileOpenXds03 in the other.
        mstmMainOpenXds(0) = tsmMainOpenXds00
        mstmMainOpenXds(1) = tsmMainOpenXds01
        mstmMainOpenXds(2) = tsmMainOpenXds02
        mstmMainOpenXds(3) = tsmMainOpenXds03
        mstmMainOpenXds(4) = tsmMainOpenXds04
        mstmMainOpenXds(5) = tsmMainOpenXds05
        mstmMainOpenXds(6) = tsmMainOpenXds06
        mstmMainOpenXds(7) = tsmMainOpenXds07
        
        ' Set only after all sixteen assignments succeed, so an exception partway through leaves
        ' the flag False and the next call fills the arrays again.
        mblnOpenArrayReady = True
        
    End Sub
    ''' <summary>
    ''' Selects the view by completing the given XDS reference through mobjDsg, passing False as the
    ''' second argument, and then calls RefreshAllOf with only its first two switches on. It depends
    ''' on mobjDsg, which StartDesigner creates, so it must not be called before a designer start
    ''' has happened. strRef is passed ByRef straight into the designer call, so the caller's string
    ''' may come back changed by that call.
    ''' </summary>
    Public Sub NavigateTo(ByRef strRef As String)
        
        ' richiede la visualizzazione su BL, rif su XDS
        ' ---------------------------------------------------------------------------
        
        mobjDsg.NvgSelectViewByCompletingXdsRef(strRef, False)
        
        ' forza l'evento mobjDsg.SelectedDefinitionChange senza clear delle raccolte bkm e fnd
        RefreshAllOf(True, True, False, False, False, False, False, False, False, False, False)
        
    End Sub
End Class
