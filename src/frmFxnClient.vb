' Connects one shared client object to the server named in the app settings and shows the
' server-dependent buttons only after a login works. It also hosts admin actions: pushing folder
' and DAD updates, copying extended settings from another server, and a two-step record transfer
' between the main connection and a second login. Load runs PrepareLogin and then LoginToServer,
' and the mblnInLog and mblnOpnd flags stop it from running again. The settings copy goes from
' cmdXSettings_Click to UpdateXSettsFromSource to DuXSettsUpdate, and each stage continues only
' when dlgXSettsTransfer.sResult is "update". Option Compare Text makes every string "=" test here
' case-insensitive, including the server-address and sResult checks.
Option Compare Text

Imports MSXML2

Friend Class frmFxnClient

    ''' <summary>
    ''' Main server connection, created with the form. Services and Client both return this same
    ''' instance, and XHttp and FxnSrv read through it.
    ''' </summary>
    Private mobjClient As New CDatClient
    ''' <summary>
    ''' Set through TransformsDirect. When True, Load skips the normal login screen and opens the
    ''' action test dialog straight away.
    ''' </summary>
    Private mblnTrDirect As Boolean
    ''' <summary>
    ''' Kept False while PrepareLogin sets the checkbox from settings, so the CheckStateChanged
    ''' handler ignores that change made by code.
    ''' </summary>
    Private mblnDrivs As Boolean
    ''' <summary>
    ''' True only while Load is running the login sequence, so a nested Load call returns early.
    ''' </summary>
    Private mblnInLog As Boolean
    ''' <summary>
    ''' Set True when Load finishes, whether the login worked or failed, and cleared by Close,
    ''' FormClosed and enabling password enforcement. While it is True, Load does not log in again.
    ''' </summary>
    Private mblnOpnd As Boolean
    ''' <summary>
    ''' Second connection used by the transfer functions. It is replaced by a new instance at the
    ''' start of each transfer button run, before the helpers use it.
    ''' </summary>
    Dim mobjClientHPr As CDatClient
    private sub cmdClose_Click( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        ' Hides the form instead of disposing it, so mobjClient and its session stay alive.
        ' Clearing mblnOpnd lets a later Load call repeat the login.
        Me.Hide
        mblnOpnd = False
    end sub
    private sub cmdReqRespWind_Click( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles cmdReqRespWind.Click
        Call rpFrmLdr.RequestResponse.ShowDialog()
    end sub
    private sub cmdTranfProcRegister_Click( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles cmdTranfProcRegister.Click
        Call rpFrmLdr.TransformsRegister.ShowDialog()
    end sub
    private sub cmdTranfProcTests_Click( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles cmdTranfProcTests.Click
        ' The user number is handed over only before the test form has been loaded.
        if  not rpFrmLdr.ActionTestLoaded then _
            rpFrmLdr.ActionTest_UserId = mobjClient.UserNo
        ' ShowDialog throws on a form that is already visible, so it is called only when the form
        ' is hidden.
        if  not rpFrmLdr.ActionTest.Visible then _
            rpFrmLdr.ActionTest.ShowDialog
    end sub
    private sub chkEnforcePsw_CheckStateChanged( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles chkEnforcePsw.CheckStateChanged

        ' Ignores the change while PrepareLogin is syncing the checkbox from settings.
        if  not mblnDrivs then exit sub

        ' CheckState is stored as a Boolean: Unchecked (0) gives False, and Checked (1) or
        ' Indeterminate (2) gives True.
        rpSettings.AppSettings.BasicEnforcePassword = chkEnforcePsw.CheckState
        mobjClient.EnforcePassword = rpSettings.AppSettings.BasicEnforcePassword
        ' Turning enforcement on clears mblnOpnd, so the Load call passes the guard and runs
        ' PrepareLogin and the login again. Turning it off only updates the client flag.
        if rpSettings.AppSettings.BasicEnforcePassword then
            mblnOpnd = false
            frmFxnClient_Load(Me,New System.EventArgs()) 'repeat to force login
        end if
    end sub
    private sub frmFxnClient_Load( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Every caption comes from rpLang group 51 for this form, items 1 to 11.
        cmdReqRespWind.Text = rpLang("frmFxnClient", 51, 1, 1, False, "", False)
        cmdTranfProcRegister.Text = rpLang("frmFxnClient", 51, 2, 1, False, "", False)
        cmdTranfProcTests.Text = rpLang("frmFxnClient", 51, 3, 1, False, "", False)
        cmdSendDadUpdate.Text = rpLang("frmFxnClient", 51, 8, 1, False, "", False)
        cmdSendDirUpdate.Text = rpLang("frmFxnClient", 51, 9, 1, False, "", False)
        cmdCustomColTemps.Text = rpLang("frmFxnClient", 51, 10, 1, False, "", False)
        cmdSiteFiles.Text = rpLang("frmFxnClient", 51, 11, 1, False, "", False)
        chkEnforcePsw.Text = rpLang("frmFxnClient", 51,  4, 1, False, "", False)
        cmdClose.Text =  rpLang("frmFxnClient", 51,  5, 1, False, "", False)
        lblInfo.Text = rpLang("frmFxnClient", 51,  6, 1, False, "", False)
        Me.Text = rpLang("frmFxnClient", 51,  7, 1, False, "", False)

        ' Direct mode hides the form and configures the client, but does not log in itself before
        ' opening the test dialog.
        if mblnTrDirect then
            Me.Hide
            PrepareLogin()
            rpFrmLdr.ActionTest.ShowDialog
            exit sub
        end if
        if mblnInLog Or mblnOpnd then exit sub
        mblnInLog = true

        Call PrepareLogin()

        ' While offline, the server buttons are hidden during the login. Refresh and DoEvents
        ' paint the waiting message before LoginToServer blocks the UI thread.
        if not mobjClient.OnLine then
            lblInfo.Text = rpLang("frmFxnClient", 1,  1, 1, False, "", False)
            cmdTranfProcRegister.Visible = false
            cmdSendDirUpdate.Visible = false
            cmdSendDadUpdate.Visible = false
            cmdReqRespWind.Visible = false
            chkEnforcePsw.Visible = false
            cmdSiteFiles.Visible = false
            cmdXSettings.Visible = false
            lblServerVer.Visible = false
            Refresh
            System.Windows.Forms.Application.DoEvents
            ' Both an exception from LoginToServer and a False result end at L1.
            on error goto L1
            if  not mobjClient.LoginToServer( true) then goto L1
            on error goto 0
        end if

        ' The status text is built from three rpLang parts around the current server address.
        lblInfo.Text = rpLang("frmFxnClient", 1,  2, 1, False, "", False) & mobjClient.FxnServerAddress & rpLang("frmFxnClient", 1,  2,  2, False, "", False) & vbnewline & vbnewline & rpLang("frmFxnClient", 1,  2,  3, False, "", False)
        lblServerVer.Text = "server ver.: " & mobjClient.GetServerVers("master", True, True, False) &  " / " & mobjClient.GetServerVers("build", True, False, True)

        cmdTranfProcRegister.Visible = true
        cmdSendDirUpdate.Visible = true
        cmdSendDadUpdate.Visible = true
        cmdReqRespWind.Visible = true
        chkEnforcePsw.Visible = true
        cmdSiteFiles.Visible = true
        cmdXSettings.Visible = true
        lblServerVer.Visible = true
        ' The extra transfer controls appear only when the address equals
        ' My.Settings.FxnExtrasServerAddress, compared case-insensitively. Nothing in Load hides
        ' them again.
        If mobjClient.FxnServerAddress = My.Settings.FxnExtrasServerAddress Then
            lblObvetroLog.Visible = True
            cmdOBVETROSet.Visible = True
            cmdOBVETRO.Visible = True
        End If
        mblnInLog = false
        mblnOpnd = true
        exit sub
L1:     lblInfo.Text = rpLang("frmFxnClient", 1,  3, 1, False, "", False) & Err.Description
        MsgBox(lblInfo.Text, MsgBoxStyle.OkOnly + MsgBoxStyle.ApplicationModal, rpData.Caption)
        on error goto 0
        mblnInLog = false
        ' mblnOpnd is set even on failure, so later Load calls do not retry until the form is
        ' closed or enforcement is switched on.
        mblnOpnd = true
    end sub
    ''' <summary>
    ''' Syncs the password checkbox and the client flag from settings. It then points the client at
    ''' the configured server type and address if the client is offline or aimed elsewhere. It never
    ''' logs in itself.
    ''' </summary>
    private sub PrepareLogin()
        Dim objCli As CDatClient : objCli = mobjClient

        mblnDrivs = false
        ' mblnDrivs stays False around this assignment so the change handler does not write the
        ' value back and re-enter Load.
        chkEnforcePsw.CheckState = IIf(rpSettings.AppSettings.BasicEnforcePassword, 1, 0)
        objCli.EnforcePassword = rpSettings.AppSettings.BasicEnforcePassword
        mblnDrivs = true

        ' "Or" evaluates all three tests, so any difference in online state, server type or
        ' address leads to reconfiguring.
        if  not objCli.OnLine _
            Or (Not objCli.FxnServerType = rpSettings.AppSettings.CreatingDADFxnSrvType) _
            Or (Not objCli.FxnServerAddress = rpSettings.AppSettings.BasicServerFoldersSrvName) then

            ' Logs off the old server before the target changes, so no session is left open there.
            if objCli.OnLine then objCli.LogoffServer(True)

            objCli.FxnServerType = rpSettings.AppSettings.CreatingDADFxnSrvType
            objCli.FxnServerAddress = rpSettings.AppSettings.BasicServerFoldersSrvName
            objCli.FxnCombinatedAuth = rpSettings.AppSettings.BasicServerFoldersSrvCombAuth
        end if

    end sub
    public readonly property XHttp() as MSXML2.XMLHTTP60
        get
            xHttp = mobjClient.XHttp
        end get
    end property
    public property TransformsDirect() as Boolean
        get
            transformsDirect = mblnTrDirect
        end get
        set(blnValue As Boolean)
            mblnTrDirect = blnValue
        end set
    end property
    public readonly property Services() as CDatClient
        get
            Services = mobjClient
        end get
    end property
    public readonly property FxnSrv() as String
        get
            FxnSrv = mobjClient.FxnServerAddress
        end get
    end property
    Public readonly property Client() as CDatClient
        get
            Client = mobjClient
        end get
    end property
    private sub frmFxnClient_FormClosed( ByVal eventSender As System.Object,  ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        mblnOpnd = false
    end sub
	''' <summary>
	''' Forwards the request element to the main client with fixed options. Callers test the result
	''' for Nothing or check its save-result nodes.
	''' </summary>
	Public Function GetXMLFromServer(ByRef objReqNd As IXMLDOMElement) As IXMLDOMElement
		GetXMLFromServer = mobjClient.GetXMLFromServer(objReqNd, "", True, True, False, Nothing, False, "")
    end function
	''' <summary>
	''' A folder is sent only when its enabling flag in settings is set, and its value is trimmed.
	''' When both are empty, only an information message is shown.
	''' </summary>
	Private Sub cmdSendDirUpdate_Click(sender As System.Object, e As System.EventArgs) Handles cmdSendDirUpdate.Click
		Dim sWebDir As String = ""
		Dim sDadDir As String = ""
		With rpSettings.AppSettings
			sDadDir = IIf(.BasicServerFoldersDadDirBln, Trim(.BasicServerFoldersDadDirVal), "")
			sWebDir = IIf(.BasicServerFoldersWebDirBln, Trim(.BasicServerFoldersWebDirVal), "")
		End With
		If sDadDir=""  And  sWebDir=""  Then
			Dim k As String = rpLang("frmFxnClient", 1,  7, 1, False, "", False)
			MsgBox(k, MsgBoxStyle.OkOnly, rpData.Caption)
		Else
			Dim k As String = rpLang("frmFxnClient", 1,  6, 1, False, "", False) & vbNewLine & vbNewLine & rpLang("frmFxnClient", 1,  6,  2, False, "", False)
			' Only Yes continues. No and Cancel fall into the empty branch.
			If MsgBox(k, MsgBoxStyle.YesNoCancel, rpData.Caption) <> MsgBoxResult.Yes Then
			Else
				' On success the form closes. On failure the client's sError text is added to the
				' message.
				If mobjClient.SendFilesUpdate(sDadDir, sWebDir, True) = False Then
					MsgBox(rpLang("frmFxnClient", 1, 5,  2, False, "", False) & mobjClient.sError, MsgBoxStyle.OkOnly, rpData.Caption)
				Else
					MsgBox(rpLang("frmFxnClient", 1, 5,  3, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
					Me.Close()
				End If
			End If
		End If
    End Sub
    Private Sub cmdSendDadUpdate_Click(sender As System.Object, e As System.EventArgs) Handles cmdSendDadUpdate.Click
    Dim k As String = rpLang("frmFxnClient", 1,  4, 1, False, "", False) & vbNewLine & vbNewLine & rpLang("frmFxnClient", 1,  4,  2, False, "", False)
    ' Same confirmation rule as the folder update: anything but Yes leaves.
    If MsgBox(k, MsgBoxStyle.YesNoCancel, rpData.Caption) <> MsgBoxResult.Yes Then
        Exit Sub
    End If
        ' Passes the TransformsDirect flag through to the DAD update.
        If mobjClient.SendDadUpdate(TransformsDirect) = False Then
            MsgBox(rpLang("frmFxnClient", 1, 5,  2, False, "", False) & mobjClient.sError, MsgBoxStyle.OkOnly, rpData.Caption)
        Else
            MsgBox(rpLang("frmFxnClient", 1, 5,  1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Me.Close()
        End If
    End Sub
    private sub cmdXVirtItems_Click( ByVal sender As System.Object,  ByVal e As System.EventArgs) Handles cmdXVirtItems.Click
        Call dlgVirtualXitems.ShowDialog()
    end sub
	private sub cmdXSettings_Click( ByVal sender As System.Object,  ByVal e As System.EventArgs) Handles cmdXSettings.Click
		' Does nothing while offline, because the list is read from the current server.
		if  not mobjClient.OnLine then exit sub

			With dlgXSettsTransfer
				' The first dialog shows the target server's settings (SourceMode False). Choosing
				' "update" starts picking the source server.
				.SetListOfItems(GetXSettsQryResElm())
				.SourceMode = False
				.AppRefLabel = mobjClient.FxnServerAddress
				.ShowDialog()
			End With
			Dim k As string = dlgXSettsTransfer.sResult

			if k = "update" then
				UpdateXSettsFromSource()
			end if

	end sub
	 ''' <summary>
	 ''' Runs the settings query on the given client, or on mobjClient when none is given. The
	 ''' origin label tells the lists apart: "target-settings" for the main server and
	 ''' "source-settings" for another one.
	 ''' </summary>
	 private function GetXSettsQryResElm(optional byRef objFxClient As CDatClient = Nothing) As IXMLDOMElement
	  dim sOrigin As string

	  if objFxClient Is nothing then
		  objFxClient = mobjClient : sOrigin = "target-settings"
	  else
		  sOrigin = "source-settings"
	  end if
	  ' Returns at most 1000 undeleted group-0 settings. The single "value" column is chosen by
	  ' type code and cast to varchar, so a 'numb' row with sttn_nmbvl 5 gives '5', and an unknown
	  ' type gives ''.
	  return objFxClient.GetFxnSqlQryResult("SELECT TOP 1000 xs.pdk as 'pdk', (xs.xc_chdt + xs.xc_chtm) as 'changed', xs.idnt_lbl as 'label', xs.idnt_name as 'name', xs.sttn_dttp as 'type', xs.idnt_dscr as 'descr', " _
	   & " CASE WHEN xs.sttn_dttp='varc' THEN xs.sttn_vrcvl WHEN xs.sttn_dttp='numb' THEN cast(xs.sttn_nmbvl as varchar) WHEN xs.sttn_dttp='decm' THEN cast(xs.sttn_dcmvl as varchar) WHEN xs.sttn_dttp='bool' THEN cast(xs.sttn_blvl as varchar) WHEN xs.sttn_dttp='date' THEN cast(xs.sttn_dtvl as varchar) WHEN xs.sttn_dttp='time' THEN cast(xs.sttn_tmvl as varchar) WHEN xs.sttn_dttp='nkey' THEN cast(xs.sttn_nkvl as varchar) ELSE '' END  as 'value'" _
	   & " FROM dbo.xstt-!- as xs WHERE xs.xc_del=0 and xs.idnt_grp = 0", sOrigin, False)
	 end function
	 ''' <summary>
	 ''' Asks for the source address, logs a temporary client into it and shows the source list.
	 ''' After "update" and a Yes/No choice, it calls DuXSettsUpdate. Every early exit returns
	 ''' False.
	 ''' </summary>
	 private function UpdateXSettsFromSource() as Boolean
	  dim sSrcAdd as string = rpSettings.AppSettings.BasicServerFoldersSrvXSettsSrc
	  dim objSrcFxnCli as CDatClient = new CDatClient
	  dim blnRes as Boolean : blnRes = false

	  ' The prompt is pre-filled with the last source used. InputBox returns an empty string on
	  ' Cancel, which is treated as cancelled.
	  sSrcAdd = InputBox(rpLang("frmFxnClient", 1,  8, 1, False, "", False), rpData.Caption, sSrcAdd)
	  if sSrcAdd = "" then 'cancelled
	  else
		  with rpU
			  ' Rejects the source when either address is a prefix of the other, so an address
			  ' that differs only by a trailing part such as a slash counts as the current server.
			  If .StartsWith(sSrcAdd, mobjClient.FxnServerAddress) _
				  Or .StartsWith(mobjClient.FxnServerAddress, sSrcAdd) Then
			  '' addresses are the same on graphic level (see IE url behavior)
				  MsgBox(rpLang("frmFxnClient", 1,  9, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
				  exit function
			  end if
		  end with

		  objSrcFxnCli.FxnServerAddress = sSrcAdd
		  ' Yes on the question turns on combined authentication for the source login.
		  objSrcFxnCli.FxnCombinatedAuth =  (MsgBox(rpLang("frmFxnClient", 1, 10, 1, False, "", False), MsgBoxStyle.YesNo, rpData.Caption) = MsgBoxResult.Yes)
		  objSrcFxnCli.FxnServerType = glbFxnMarshaller

		  ' The same failure text as a failed main login is shown before leaving.
		  if Not objSrcFxnCli.LoginToServer(False) Then _
		  	 MsgBox(rpLang("frmFxnClient", 1,  3, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption) : exit function

		  ' The source address is remembered only after its login has worked.
		  rpSettings.AppSettings.BasicServerFoldersSrvXSettsSrc = sSrcAdd

		  '' load the settings nlist
		  With dlgXSettsTransfer
			  .SetListOfItems(GetXSettsQryResElm(objSrcFxnCli))
			  .SourceMode = True
			  .AppRefLabel = objSrcFxnCli.FxnServerAddress
			  .ShowDialog()
		  End With
		  ' Closing the source dialog without "update" ends the copy.
		  if not dlgXSettsTransfer.sResult = "update" then exit function

		  ' Yes copies with values, No copies without values, and Cancel copies nothing.
		  select case MsgBox(rpLang("frmFxnClient", 1,  11, 1, False, "", False), MsgBoxStyle.YesNoCancel, rpData.Caption)
			  case MsgBoxResult.Yes
				  blnRes = DuXSettsUpdate(objSrcFxnCli, True)
			  case MsgBoxResult.No
				  blnRes = DuXSettsUpdate(objSrcFxnCli, False)
			  case else : exit function
		  End Select
	  end if
	  return blnRes
	 End Function

	 ''' <summary>
	 ''' Builds an xsett-data document holding the target list and then the source list. It loads
	 ''' the "syst-make-setts-save-xsl" stylesheet, sets its updateValues parameter, transforms, and
	 ''' sends the result to the main server. Any exception leaves the result False.
	 ''' </summary>
	 Private Function DuXSettsUpdate(ByRef objFromClient as CDatClient, blnUpdateValues as boolean) as boolean
	  Dim xdoSubmit, xdoResult As DOMDocument60
	  Dim objXml as CdatXML 'contains the save-settings.xsl

	  xdoSubmit = new DOMDocument60
	  xdoResult = new DOMDocument60
	  objXml = new CdatXML
	  DuXSettsUpdate = false

	  xdoSubmit.async = false
	  xdoSubmit.loadXML("<?xml version='1.0' encoding='utf-8'?><xsett-data/>")

	  Try
		  with xdoSubmit
			  with .documentElement
				  ' Order inside xsett-data: the current server's list first, then the source
				  ' server's list.
				  .appendChild(GetXSettsQryResElm())
			  end with
			  with .documentElement
				  .appendChild(GetXSettsQryResElm(objFromClient))
			  end with
		  end with

		  With objXml
			  'xsl template
			  If .Load("syst-make-setts-save-xsl", "", "", 0, "", False, False) = False Then
			      MsgBox(objXml.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption) : Exit Function
			  Else
				  ' Sets the "select" attribute of the stylesheet child named updateValues to the
				  ' XPath literal true() or false().
				  rpU.SetChildNdAttr(.DocumentElement, "*[@name='updateValues']", "select", _
					  IIf(blnUpdateValues, "true()", "false()"), True)
				  'make change-setts.xml
				  TransformDomToObject(xdoSubmit, .DOM, xdoResult)
				  'save/insert settings
				  if not xdoResult.selectSingleNode("//x_settings") is nothing then
					  ' The save counts as done only when the response has a save-result of type
					  ' ok.
					  if GetXMLFromServer(xdoResult.documentElement).selectSingleNode("//save-result[@type='ok']") is nothing then
						  exit function
					  end if
				  end if
			  End If
		  End With
		  DuXSettsUpdate = true
	  Catch ex As Exception
	  End Try
	 end function

   private sub cmdLsvRegister_Click( ByVal sender As System.Object,  ByVal e As System.EventArgs) Handles cmdLsvRegister.Click
       call dlgLsvRegister.ShowDialog()
    ' Register proposals are saved after the dialog closes, whatever the user did in it.
    rpSettings.AppSettings.LsvRegsProposalSave()
   end sub
   private sub cmdSiteFiles_Click( ByVal sender As System.Object,  ByVal e As System.EventArgs) Handles cmdSiteFiles.Click
    call frmSiteFile.ShowDialog()
   end sub
   private sub cmdCustomColTemps_Click( ByVal sender As System.Object,  ByVal e As System.EventArgs) Handles cmdCustomColTemps.Click
    call frmCustomColTemps.ShowDialog()
   end sub
    Private Sub cmdOBVETRO_Click(sender As Object, e As EventArgs) Handles cmdOBVETRO.Click
        ' Hides the other transfer step until a later Load call shows it again.
        cmdOBVETROSet.Visible = False
        If ObvetroUpdateByAdmin() = False Then Exit Sub
        MsgBox("OK!")
        Exit Sub
    End Sub
    ''' <summary>
    ''' Logs a fresh second client into My.Settings.FxnExtrasLoginAddress after the user confirms
    ''' the login. It then copies each document type in a fixed order and stops at the first type
    ''' that fails.
    ''' </summary>
    Private Function ObvetroUpdateByAdmin() As Boolean
        Dim blRes As Boolean

        mobjClientHPr = New CDatClient
        blRes = False
        lblObvetroLog.Text = "OBVETRO log:"
        MsgBox("Nyní se zalotujte jako admin do PROD systému...")
        mobjClientHPr.FxnServerAddress = My.Settings.FxnExtrasLoginAddress
        mobjClientHPr.FxnCombinatedAuth = False
        If mobjClientHPr.LoginToServer(False) = False Then
            Exit Function
        End If
        If MsgBox("Proběhlo zalogování?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
            Exit Function
        End If

        ' The same type is run three times with different filters, so each kind keeps its own
        ' last-copied key.
        If ObvetroLoadAType("kontakt", "kntk", "jmatp_tpknt = 'subjekt'") = False Then Exit Function
        If ObvetroLoadAType("kontakt", "kntk", "jmatp_tpknt = 'osoba'") = False Then Exit Function
        If ObvetroLoadAType("kontakt", "kntk", "jmatp_tpknt = 'zastupce'") = False Then Exit Function
        If ObvetroLoadAType("pracovnik", "prcv") = False Then Exit Function
        If ObvetroLoadAType("projekt", "prjk") = False Then Exit Function
        If ObvetroLoadAType("ukol", "ukol") = False Then Exit Function
        If ObvetroLoadAType("vyuctovani_prace", "vctprc") = False Then Exit Function
        If ObvetroLoadAType("faktura", "fktr") = False Then Exit Function
        If ObvetroLoadAType("financni_zaznam", "fnnzzn") = False Then Exit Function

        blRes = True
        Return blRes
    End Function
    ''' <summary>
    ''' Copies in increments. It finds the highest xc_srckey on the main server, asks the second
    ''' server for up to 10 rows whose pdk is higher, fetches those documents, and sends them
    ''' through obvetro-inputs.xsl to the main server in two passes. For example, if the top
    ''' xc_srckey is 250, the second server returns pdk 251 and up.
    ''' </summary>
    Private Function ObvetroLoadAType(ByVal sFdtName As String, ByVal sFdtShort As String, Optional ByVal sCondition As String = "") As Boolean
        Dim objAddRes As IXMLDOMElement
        Dim objReqNL As IXMLDOMNodeList
        Dim aParms() As String
        Dim objRes As DOMDocument60 = New DOMDocument60
        Dim objTrDoc As DOMDocument60
        Dim aRows() As Long
        Dim lLast As Long
        Dim sqlSel As String
        Dim i As Long

        ObvetroLog("• " & sFdtName, False)

        sqlSel = "SELECT TOP 1 xc_srckey as 'key' FROM dbo."
        sqlSel = sqlSel & sFdtShort
        sqlSel = sqlSel & "-!- as xtop WHERE xc_srckey > 0"
        If sCondition <> "" Then sqlSel = sqlSel & " and " & sCondition
        sqlSel = sqlSel & " ORDER BY xc_srckey DESC"
        ' The optional condition is added to both queries, so the last key is looked up within the
        ' same subset that is fetched.
        lLast = rpU.ConvertToLngLng(rpU.GetChildNdAttr(mobjClient.GetFxnSqlQryResult(sqlSel, "", False), "//row[1]", "key"))

        sqlSel = "SELECT TOP 10 pdk as 'pdk', xc_srckey as 'key' FROM dbo."
        sqlSel = sqlSel & sFdtShort
        sqlSel = sqlSel & "-!- as top10 WHERE pdk > " & lLast
        If sCondition <> "" Then sqlSel = sqlSel & " and " & sCondition
        sqlSel = sqlSel & " ORDER BY pdk ASC"
        objReqNL = mobjClientHPr.GetFxnSqlQryResultNdLst(sqlSel, sFdtName, True, True)

        ' A failed query returns False, while an empty result counts as success.
        If objReqNL Is Nothing Then Exit Function
        If objReqNL.length = 0 Then
            ObvetroLog(": 0", True)
            ObvetroLoadAType = True
            Exit Function
        End If

        ReDim aParms(objReqNL.length - 1)
        ReDim aRows(objReqNL.length - 1)

        ObvetroLog(": " & objReqNL.length, True)

        ' Fills parallel arrays with one type name and one pdk per row for a single document-set
        ' request.
        For i = 0 To objReqNL.length - 1
            aParms(i) = sFdtName
            aRows(i) = rpU.ConvAttrToLngLng(objReqNL.item(i), "pdk")
        Next

        objAddRes = mobjClientHPr.GetDocumentSetElm(aParms, aRows, False)
        If objAddRes Is Nothing Then
            MsgBox("General get-doc error.")
            Exit Function
        End If

        objRes.async = False
        objRes.setProperty("SelectionLanguage", "XPath")
        objRes.loadXML("<?xml version='1.0' encoding='utf-8'?><input/>")

        ' Appends the whole container that holds the fetched documents, not just the first
        ' element.
        objRes.documentElement.appendChild(objAddRes.parentNode)

        objTrDoc = rpU.ApplyTemplate(objRes.documentElement, rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & rpSettings.System_Renamed.SfTemps & "\obvetro-inputs.xsl", "", False, "", "", 0, "", False, Nothing)
        objAddRes = mobjClient.GetXMLFromServer(objTrDoc.documentElement, "", True, True, False, Nothing, False, "")
        If objAddRes Is Nothing Then Exit Function
        ' The first pass's server response is added to the input and marked ph-4-request before
        ' the second transform.
        objAddRes = objRes.documentElement.appendChild(objAddRes)
        objAddRes.setAttribute("type", "ph-4-request")

        objTrDoc = rpU.ApplyTemplate(objAddRes, rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & rpSettings.System_Renamed.SfTemps & "\obvetro-inputs.xsl", "", False, "", "", 0, "", False, Nothing)
        objAddRes = mobjClient.GetXMLFromServer(objTrDoc.documentElement, "", True, True, False, Nothing, False, "")

        If objAddRes Is Nothing Then
            MsgBox("General save error.")
            Exit Function
        End If

        ' Any error save-result fails the type, and the first one is shown.
        If objAddRes.selectNodes("/response/save-result[@type='error']").length > 0 Then
            MsgBox("Save error:  " & objAddRes.selectSingleNode("/response/save-result[@type='error']").xml)
            Exit Function
        End If

        ObvetroLoadAType = True
    End Function
    Private Sub cmdOBVETROSet_Click(sender As Object, e As EventArgs) Handles cmdOBVETROSet.Click
        cmdOBVETRO.Visible = False
        If ObvetroWriteAsBo() = False Then Exit Sub
        MsgBox("OK!")
        Exit Sub
    End Sub
    ''' <summary>
    ''' Logs a fresh second client in as the back-office user, syncs invoice states with
    ''' ObvetroUpdateInvc, and then transfers financial records one per call with a random pause
    ''' after each.
    ''' </summary>
    Private Function ObvetroWriteAsBo() As Boolean
        Dim blRes As Boolean
        Dim lNextWt As Long
        Dim lngSec As Long

        mobjClientHPr = New CDatClient
        blRes = False
        lblObvetroLog.Text = "HWXbo log:"
        MsgBox("Nyní se zalotujte jako BACK-OFFICE do PROD systému...")
        mobjClientHPr.FxnServerAddress = My.Settings.FxnExtrasLoginAddress
        mobjClientHPr.FxnCombinatedAuth = False
        If mobjClientHPr.LoginToServer(False) = False Then
            Exit Function
        End If
        If MsgBox("Proběhlo zalogování BO?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
            Exit Function
        End If

        ' If the invoice sync fails, no financial records are sent.
        If ObvetroUpdateInvc() = False Then
            ObvetroLog("Neoznačily se stavy fa!")
            GoTo L0
        End If

        ' Runs at most 100 records per click and stops at the first failure. When no unsent record
        ' is left, ObvetroWriteFinR also returns False, so a finished run ends here without the
        ' final "OK!" message.
        For lNextWt = 0 To 99
            If ObvetroWriteFinR() = False Then
                ObvetroLog("Exit!")
                GoTo L0
            End If
            ' The pause is between 90000 and 140000 ms. For example, 123456 is logged as "1. wait
            ' 123s".
            lngSec = rpU.RandomLng(90000, 140000)
            ObvetroLog(CStr(lNextWt + 1) & ". wait " & CStr(CLng(lngSec / 1000)) & "s")
            rpU.WaitFor(lngSec)
        Next
        blRes = True

L0:
        ObvetroWriteAsBo = blRes
    End Function
    ''' <summary>
    ''' Finds invoices on the main server changed within the last month with state 'u'. It looks up
    ''' the same invoice numbers on the second server in any state other than 's', and sends one
    ''' save-document that copies the main state and payment date wherever the states differ.
    ''' </summary>
    Private Function ObvetroUpdateInvc() As Boolean
        Dim objFaR, objFlR, objHprR As IXMLDOMElement
        Dim objRes As DOMDocument60 = New DOMDocument60
        Dim objNL, objCLNL As IXMLDOMNodeList
        Dim objCurEl As IXMLDOMElement
        Dim sqlSel, sCur, sCL As String

        sqlSel = "SELECT pdk as 'pdk', hlvc_cslfkt as 'cislo', smast_stav as 'stav', smast_dtmuhr as 'dat_uhr'"
        sqlSel = sqlSel & " FROM dbo.fktr-!- as f"
        sqlSel = sqlSel & " WHERE xc_del=0 and xc_chdt > DATEADD(MONTH,-1, GETDATE()) and smast_stav='u'"
        sqlSel = sqlSel & " ORDER BY pdk ASC"

        objFaR = mobjClient.GetFxnSqlQryResult(sqlSel, "", False)

        If objFaR Is Nothing Then
            ObvetroUpdateInvc = False
            Exit Function
        End If

        ' Rows whose number is 0 are skipped. An empty result returns True before the second
        ' query, so the IN list is never empty.
        objNL = objFaR.selectNodes("//row[@cislo!=0]")
        If objNL.length = 0 Then
            ObvetroUpdateInvc = True
            Exit Function
        End If

        sCur = ""
        ' Joins the numbers without quotes, for example "101, 102".
        For Each objCurEl In objNL
            If sCur = "" Then
                sCur = objCurEl.getAttribute("cislo")
            Else
                sCur = sCur + ", " & objCurEl.getAttribute("cislo")
            End If
        Next

        sqlSel = "SELECT pdk as 'pdk', hlvc_cslfkt as 'cislo', smast_stav as 'stav', smast_dtmuhr as 'dat_uhr'"
        sqlSel = sqlSel & " FROM dbo.fktr-!- as f"
        sqlSel = sqlSel & " WHERE xc_del=0 and hlvc_cslfkt IN (" & sCur & ") and not(smast_stav='s')"
        sqlSel = sqlSel & " ORDER BY pdk ASC"

        objHprR = mobjClientHPr.GetFxnSqlQryResult(sqlSel, "", False)

        If objHprR Is Nothing Then
            Exit Function
        End If

        objCLNL = objHprR.selectNodes("//row[@cislo!=0]")
        If objCLNL.length = 0 Then
            ObvetroUpdateInvc = True
            Exit Function
        End If

        sCL = ""
        For Each objFlR In objCLNL
            ' Matches each second-server row to the main-server row with the same invoice number.
            objCurEl = objFaR.selectSingleNode("//row[@cislo=" & objFlR.getAttribute("cislo") & "]")
            If objCurEl IsNot Nothing Then
                If rpU.GetAttribute(objFlR, "stav") <> rpU.GetAttribute(objCurEl, "stav") Then
                    sCL = sCL & "<faktura dkey='" & objFlR.getAttribute("pdk") & "'><suma_a_stav>"
                    sCL = sCL & "<stav changed='true'>" & rpU.GetAttribute(objCurEl, "stav") & "</stav>"
                    ' Only the text before "T" in the payment date is kept, which is the date
                    ' without its time part.
                    sCL = sCL & "<datum_uhrady changed='true'>" & rpU.SubstrBefore(rpU.GetAttribute(objCurEl, "dat_uhr"), "T") & "</datum_uhrady>"
                    sCL = sCL & "</suma_a_stav></faktura>"
                End If
            End If
        Next

        ' The request is sent only when at least one state differs.
        If sCL <> "" Then
            sCL = "<request><save-document>" & sCL & "</save-document></request>"
            objRes = New DOMDocument60
            objRes.loadXML(sCL)
            If mobjClientHPr.GetXMLFromServer(objRes.documentElement, "", True, True) Is Nothing Then Exit Function
        End If

        ObvetroUpdateInvc = True
    End Function
    ''' <summary>
    ''' Moves one financial record per call. It takes the lowest-pdk undeleted record of xc_toprnd
    ''' 52003 that has no xc_srckey, copies its file attachments, and saves it on the second server.
    ''' It then writes the new key back as source_key, so the next call picks the next record.
    ''' </summary>
    Private Function ObvetroWriteFinR() As Boolean
        Dim fzElm, reqEl, reqFlEl, flEl As IXMLDOMElement
        Dim fzLst As IXMLDOMNodeList
        Dim sFls(), sNms(), sFNms(), sPrs() As String
        Dim aAre() As Boolean
        Dim lIt As Long
        Dim sqlSel As String
        Dim objRes As DOMDocument60 = New DOMDocument60
        Dim objReq As DOMDocument60 = New DOMDocument60
        Dim objSRes As DOMDocument60 = New DOMDocument60
        Dim dkey As Long
        Dim lNewKey As Long

        'set default return to false
        ObvetroWriteFinR = False

        sqlSel = "SELECT TOP 1 fz.pdk as 'pdk', fz.xc_srckey as 'key'"
        sqlSel = sqlSel & ", p1.xc_srckey as 'p1-key', pj.xc_srckey as 'pj-key', p2.xc_srckey as 'p2-key'"
        sqlSel = sqlSel & " FROM dbo.fnnzzn-!- as fz LEFT JOIN dbo.prcv-!- as p1 ON p1.pdk=fz.fdk1 LEFT JOIN dbo.prjk-!- as pj ON pj.pdk=fz.fdk2 LEFT JOIN dbo.prcv-!- as p2 ON p2.pdk=fz.fdk3"
        sqlSel = sqlSel & " WHERE fz.xc_del=0 and fz.xc_toprnd=52003 and fz.xc_srckey IS NULL "
        sqlSel = sqlSel & " ORDER BY pdk ASC"

        fzElm = mobjClient.GetFxnSqlQryResult(sqlSel, "", False)

        If fzElm Is Nothing Then
            Exit Function
        End If

        fzElm = fzElm.selectSingleNode("//row[1]")

        If fzElm Is Nothing Then
            MsgBox("Hotovo.")
            Exit Function
        End If

        dkey = rpU.ConvAttrToLngLng(fzElm, "pdk")

        If dkey <= 0 Then
            Exit Function
        Else
            ObvetroLog("FZ " & dkey)
        End If

        objRes.async = False
        objRes.setProperty("SelectionLanguage", "XPath")
        objRes.loadXML("<?xml version='1.0' encoding='utf-8'?><input/>")
        ' The query row, including the joined p1-key, pj-key and p2-key values, is kept beside the
        ' document in the input.
        objRes.documentElement.appendChild(fzElm.cloneNode(true))

        ' From here fzElm points to the appended full document, which is the node transformed
        ' later.
        fzElm = objRes.documentElement.appendChild(mobjClient.GetSingleDocumentElm("financni_zaznam", dkey, True, True))

        sqlSel = "SELECT TOP 1000 fz.pdk as 'pdk', fz.xc_srckey as 'key', fl.psk as 'psk', fl.ref as 'reference', fl.icn as 'icon', fl.capt as 'caption', fl.size as 'size' FROM dbo.fnnzzn-!- as fz LEFT JOIN dbo.fnnzzn_xc_add-!- as fl ON fl.tdk=fz.pdk"
        ' Only attachment rows of type 'file' are selected for this record.
        sqlSel = sqlSel & " WHERE fz.pdk = " & dkey & " and fl.typ = 'file'"

        fzLst = mobjClient.GetFxnSqlQryResultNdLst(sqlSel, "statistics", True, True)

        If fzLst Is Nothing Then Exit Function
        If fzLst.length > 0 Then

            objRes.documentElement.appendChild(fzLst(0).parentNode.cloneNode(true))

            ReDim aAre(fzLst.length - 1)
            ReDim sFls(fzLst.length - 1)
            ReDim sNms(fzLst.length - 1)
            ReDim sFNms(fzLst.length - 1)
            ReDim sPrs(fzLst.length - 1)

            ' For each attachment, a reference such as "a/b/c.pdf" gives the name "c.pdf" and the
            ' folder "a/b". The fixed array and field ids go into the parameter string.
            For lIt = 0 To fzLst.length - 1

                aAre(lIt) = True
                sFls(lIt) = "base64"
                sNms(lIt) = rpU.SubstrAfterLast(rpU.GetAttribute(fzLst(lIt), "reference"), "/")
                sFNms(lIt) = rpU.SubstrBeforeLast(rpU.GetAttribute(fzLst(lIt), "reference"), "/")
                sPrs(lIt) = "type=financni_zaznam~key=" & rpU.GetAttribute(fzLst(lIt), "pdk") & "~arrayid=100225~arraykey=" & rpU.GetAttribute(fzLst(lIt), "psk") & "~fieldid=10003474"
            Next

            objSRes = mobjClient.LoadFiles(sFls, sNms, sFNms, sPrs, aAre, True, Nothing)

            If objSRes Is Nothing Then
                Exit Function
            End If

            fzLst = objSRes.selectNodes("/response/load-files/file")

            reqEl = objReq.appendChild(objReq.createElement("request"))

            For lIt = 0 To fzLst.length - 1

                flEl = reqEl.appendChild(objReq.createElement("save-files"))
                flEl.setAttribute("file-type", "base64")
                flEl.setAttribute("attach", "true")

                flEl = flEl.appendChild(objReq.createElement("file"))
                ' A leading "/" is added so that the text after the last slash is taken even when
                ' the name has no slash.
                flEl.setAttribute("name", rpU.SubstrAfterLast("/" & rpU.GetAttribute(fzLst(lIt), "name"), "/"))
                flEl.setAttribute("attach", "true")
                flEl.text = fzLst(lIt).text

            Next

            ' All files go to the second server in one request, and its response is added to the
            ' input document.
            reqEl = mobjClientHPr.GetXMLFromServer(reqEl, "", True, True, False, Nothing, False, "")

            If reqEl Is Nothing Then
                Exit Function
            Else
                objRes.documentElement.appendChild(reqEl)
            End If

        End If

        objSRes = rpU.ApplyTemplate(fzElm, rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & rpSettings.System_Renamed.SfTemps & "\obvetro-inputs.xsl", "", True, "", "", 0, "", False, Nothing)

        If objSRes Is Nothing Then
            Exit Function
        End If

        fzElm = mobjClientHPr.GetXMLFromServer(objSRes.documentElement, "", False, False, False, Nothing, False, "")

        If fzElm Is Nothing Then
            Exit Function
        End If

        ' The new key is the dkey of the ok save-result. A missing or non-positive key fails the
        ' record.
        lNewKey = rpU.ConvAttrToLngLng(fzElm.selectSingleNode("//save-result[@type='ok']"), "dkey")

        If lNewKey <= 0 Then
            Exit Function
        Else
            ObvetroLog(" = " & lNewKey, True)
        End If

        ' Writes the new key back to the main record and resets to_process_nd, which keeps the
        ' record out of the next selection.
        objReq = New DOMDocument60
        reqEl = rpU.InsertElm(objReq.appendChild(objReq.createElement("request")), "save-document", False, Nothing, "", False)
        fzElm = rpU.InsertElm(reqEl, "financni_zaznam", False, Nothing, "", False)
        fzElm.setAttribute("dkey", CStr(dkey))

        reqFlEl = rpU.InsertElm(fzElm, "x_common", False, Nothing, "", False)
        flEl = rpU.InsertElm(reqFlEl, "to_process_nd", False, Nothing, "", False)
        flEl.setAttribute("changed", "true")
        flEl.text = "0"

        flEl = rpU.InsertElm(reqFlEl, "source_key", False, Nothing, "", False)
        flEl.setAttribute("changed", "true")
        flEl.text = lNewKey

        reqEl = mobjClient.GetXMLFromServer(objReq.documentElement, "", False, False, False, Nothing, False, "")

        If reqEl.selectNodes("/response/save-result[@type='error']").length > 0 Then
            MsgBox("Save error:  " & reqEl.selectSingleNode("/response/save-result[@type='error']").xml)
            Exit Function
        End If

        ObvetroWriteFinR = True

        ObvetroLog(" ok", True)
        Exit Function
    End Function
    Private Sub ObvetroLog(sCapt As String, Optional bTheSameLine As Boolean = False)
        ' Each entry is cut to its first 25 characters and starts a new line unless bTheSameLine
        ' is set. DoEvents repaints the label during the long waits.
        lblObvetroLog.Text += IIf(bTheSameLine, "", vbNewLine) & Mid(sCapt, 1, 25)
        System.Windows.Forms.Application.DoEvents
    End Sub
End Class
