' Keeps at most one live instance of each of the application's forms: each form is created on
' first request and reused afterwards, so callers share one window object per form type. Each form
' has a private field, a read-only accessor that creates the form when the field is Nothing, and a
' Boolean "Loaded" property that reports or forces the field's state. Clearing a field only drops
' this class's reference, and nothing here calls Close or Dispose on a form. DestroyAllForms
' resets every form field at once and runs from the constructor. A user id and a wizard stop flag
' are kept beside the forms and survive that reset.
Option Strict Off
Option Explicit On

''' <summary>
''' Friend limits the loader to this assembly. Each loader instance owns its own cache, so two
''' loaders would hand out two different instances of the same form.
''' </summary>
Friend Class frmLoader

      ''' <summary>
      ''' Nothing means the About form has not been created yet or has been released; this field is
      ''' the only record of the cached instance.
      ''' </summary>
      Private mfrmAbout As frmAbout
      ''' <summary>
      ''' The first read creates the form, and every later read returns that same object until
      ''' AboutLoaded = False or DestroyAllForms clears the field, so reading it never yields
      ''' Nothing.
      ''' </summary>
      Public ReadOnly Property About() As frmAbout
            Get
                  If IsNothing (mfrmAbout) Then mfrmAbout = New frmAbout
                  About = mfrmAbout
            End Get
      End Property
      ''' <summary>
      ''' Reading it tells whether an instance is cached without creating one, unlike About. Setting
      ''' True creates an instance only when none exists, and setting False drops the reference only
      ''' when one exists. The other two combinations change nothing, so repeating a set is
      ''' harmless.
      ''' </summary>
      Public Property AboutLoaded() As Boolean
            Get
                  AboutLoaded = Not IsNothing (mfrmAbout)
            End Get
            Set(ByVal value As Boolean)
                  ' And evaluates both operands here, but both are Boolean, so the result matches
                  ' AndAlso.
                  If value And IsNothing (mfrmAbout) Then
                        mfrmAbout = New frmAbout
                  ElseIf Not value And Not IsNothing (mfrmAbout) Then 
                        ' Only the reference is dropped. If the form is still shown or held
                        ' elsewhere, that object lives on, and the next About read builds a
                        ' second, separate instance.
                        mfrmAbout = Nothing
                  End If
            End Set
      End Property

      ''' <summary>
      ''' Same lazy pattern as About: the field is filled on the first ActionTest read and reused
      ''' until it is cleared.
      ''' </summary>
      Private mfrmActionTest As frmActionTest
      Public ReadOnly Property ActionTest() As frmActionTest
            Get
                  If IsNothing (mfrmActionTest) Then mfrmActionTest = New frmActionTest
                  ActionTest = mfrmActionTest
            End Get
      End Property

	  ''' <summary>
	  ''' A class-level Dim makes this a private field. It holds a user id for the action test but
	  ''' does not follow that form's lifetime: clearing mfrmActionTest or calling DestroyAllForms
	  ''' leaves it as it was. It starts as an empty string, not Nothing.
	  ''' </summary>
	  Dim mstrATPUserId As String = ""
	  ''' <summary>
	  ''' A plain pass-through with no checks; any string, including Nothing, is stored as given.
	  ''' </summary>
	  Public Property ActionTest_UserId() As String
		  Get
			  ActionTest_UserId = mstrATPUserId
		  End Get
		  Set(ByVal value As String)
			  mstrATPUserId = value
		  End Set
	  End Property

	  ''' <summary>
	  ''' Example: with nothing cached, ActionTestLoaded = True creates an instance and the getter
	  ''' then reads True. A second True changes nothing, and False clears the field so the getter
	  ''' reads False.
	  ''' </summary>
	  Public Property ActionTestLoaded() As Boolean
            Get
                  ActionTestLoaded = Not IsNothing (mfrmActionTest)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmActionTest) Then
                        mfrmActionTest = New frmActionTest
                  ElseIf Not value And Not IsNothing (mfrmActionTest) Then 
                        mfrmActionTest = Nothing
                  End If
            End Set
      End Property

      ''' <summary>
      ''' Each form from here on repeats the field, accessor and Loaded pattern. Each pair reads and
      ''' writes only its own field, so changing one form's state never affects another's.
      ''' </summary>
      Private mfrmActResCheckSett As frmActResCheckSett
      Public ReadOnly Property ActResCheckSett() As frmActResCheckSett
            Get
                  If IsNothing (mfrmActResCheckSett) Then mfrmActResCheckSett = New frmActResCheckSett
                  ActResCheckSett = mfrmActResCheckSett
            End Get
      End Property
      ''' <summary>
      ''' Lets a caller test for a cached settings form without the side effect of creating one,
      ''' which reading ActResCheckSett would have.
      ''' </summary>
      Public Property ActResCheckSettLoaded() As Boolean
            Get
                  ActResCheckSettLoaded = Not IsNothing (mfrmActResCheckSett)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmActResCheckSett) Then
                        mfrmActResCheckSett = New frmActResCheckSett
                  ElseIf Not value And Not IsNothing (mfrmActResCheckSett) Then 
                        mfrmActResCheckSett = Nothing
                  End If
            End Set
      End Property

      Private mfrmActStep As frmActStep
      ''' <summary>
      ''' This accessor creates the form as soon as it is read, so code that only wants to check for
      ''' an instance must use ActStepLoaded instead.
      ''' </summary>
      Public ReadOnly Property ActStep() As frmActStep
            Get
                  If IsNothing (mfrmActStep) Then mfrmActStep = New frmActStep
                  ActStep = mfrmActStep
            End Get
      End Property
      Public Property ActStepLoaded() As Boolean
            Get
                  ActStepLoaded = Not IsNothing (mfrmActStep)
            End Get
            Set(ByVal value As Boolean)
                  ' An instance created here is the same object that ActStep returns afterwards,
                  ' because the getter finds the field already set.
                  If value And IsNothing (mfrmActStep) Then
                        mfrmActStep = New frmActStep
                  ElseIf Not value And Not IsNothing (mfrmActStep) Then 
                        mfrmActStep = Nothing
                  End If
            End Set
      End Property

      Private mfrmActVarOptions As frmActVarOptions
      ''' <summary>
      ''' Repeated reads return the same object, so settings placed on this form by one caller are
      ''' seen by the next until the field is cleared.
      ''' </summary>
      Public ReadOnly Property ActVarOptions() As frmActVarOptions
            Get
                  If IsNothing (mfrmActVarOptions) Then mfrmActVarOptions = New frmActVarOptions
                  ActVarOptions = mfrmActVarOptions
            End Get
      End Property
      Public Property ActVarOptionsLoaded() As Boolean
            Get
                  ActVarOptionsLoaded = Not IsNothing (mfrmActVarOptions)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmActVarOptions) Then
                        mfrmActVarOptions = New frmActVarOptions
                  ElseIf Not value And Not IsNothing (mfrmActVarOptions) Then 
                        mfrmActVarOptions = Nothing
                  End If
            End Set
      End Property

      Private mfrmAppSettsDetail As frmAppSettsDetail
      Public ReadOnly Property AppSettsDetail() As frmAppSettsDetail
            Get
                  If IsNothing (mfrmAppSettsDetail) Then mfrmAppSettsDetail = New frmAppSettsDetail
                  AppSettsDetail = mfrmAppSettsDetail
            End Get
      End Property
      ''' <summary>
      ''' Setting AppSettsDetailLoaded = True has the same effect on the cache as one read of
      ''' AppSettsDetail, without returning the object.
      ''' </summary>
      Public Property AppSettsDetailLoaded() As Boolean
            Get
                  AppSettsDetailLoaded = Not IsNothing (mfrmAppSettsDetail)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmAppSettsDetail) Then
                        mfrmAppSettsDetail = New frmAppSettsDetail
                  ElseIf Not value And Not IsNothing (mfrmAppSettsDetail) Then 
                        mfrmAppSettsDetail = Nothing
                  End If
            End Set
      End Property

      Private mfrmCmpAnalyse As frmCmpAnalyse
      ''' <summary>
      ''' The lazy getter returns the cached analysis form, creating it only when the field is
      ''' Nothing.
      ''' </summary>
      Public ReadOnly Property CmpAnalyse() As frmCmpAnalyse
            Get
                  If IsNothing (mfrmCmpAnalyse) Then mfrmCmpAnalyse = New frmCmpAnalyse
                  CmpAnalyse = mfrmCmpAnalyse
            End Get
      End Property
      Public Property CmpAnalyseLoaded() As Boolean
            Get
                  CmpAnalyseLoaded = Not IsNothing (mfrmCmpAnalyse)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmCmpAnalyse) Then
                        mfrmCmpAnalyse = New frmCmpAnalyse
                  ElseIf Not value And Not IsNothing (mfrmCmpAnalyse) Then 
                        ' After this line the next CmpAnalyse read constructs a brand new form, so
                        ' any state on the old instance is not carried over.
                        mfrmCmpAnalyse = Nothing
                  End If
            End Set
      End Property

      Private mfrmDocAndRoles As frmDocAndRoles
      ''' <summary>
      ''' Shares the lazy creation rule of the other accessors: the document and roles form is built
      ''' on first use.
      ''' </summary>
      Public ReadOnly Property DocAndRoles() As frmDocAndRoles
            Get
                  If IsNothing (mfrmDocAndRoles) Then mfrmDocAndRoles = New frmDocAndRoles
                  DocAndRoles = mfrmDocAndRoles
            End Get
      End Property
      Public Property DocAndRolesLoaded() As Boolean
            Get
                  DocAndRolesLoaded = Not IsNothing (mfrmDocAndRoles)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmDocAndRoles) Then
                        mfrmDocAndRoles = New frmDocAndRoles
                  ElseIf Not value And Not IsNothing (mfrmDocAndRoles) Then 
                        mfrmDocAndRoles = Nothing
                  End If
            End Set
      End Property

      Private mfrmErrorView As frmErrorView
      ''' <summary>
      ''' Every caller that reads ErrorView gets the same instance, so content set on it by one
      ''' caller is visible to the next until the field is cleared.
      ''' </summary>
      Public ReadOnly Property ErrorView() As frmErrorView
            Get
                  If IsNothing (mfrmErrorView) Then mfrmErrorView = New frmErrorView
                  ErrorView = mfrmErrorView
            End Get
      End Property
      Public Property ErrorViewLoaded() As Boolean
            Get
                  ErrorViewLoaded = Not IsNothing (mfrmErrorView)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmErrorView) Then
                        mfrmErrorView = New frmErrorView
                  ElseIf Not value And Not IsNothing (mfrmErrorView) Then 
                        mfrmErrorView = Nothing
                  End If
            End Set
      End Property

      Private mfrmExprRecognize As frmExprRecognize
      Public ReadOnly Property ExprRecognize() As frmExprRecognize
            Get
                  If IsNothing (mfrmExprRecognize) Then mfrmExprRecognize = New frmExprRecognize
                  ExprRecognize = mfrmExprRecognize
            End Get
      End Property
      Public Property ExprRecognizeLoaded() As Boolean
            Get
                  ExprRecognizeLoaded = Not IsNothing (mfrmExprRecognize)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmExprRecognize) Then
                        mfrmExprRecognize = New frmExprRecognize
                  ElseIf Not value And Not IsNothing (mfrmExprRecognize) Then 
                        mfrmExprRecognize = Nothing
                  End If
            End Set
      End Property

      ''' <summary>
      ''' Unlike the other forms, this one can be replaced at any time through FxnClientNew, so a
      ''' reference taken earlier may no longer be the cached one.
      ''' </summary>
      Private mfrmFxnClient As frmFxnClient
      ''' <summary>
      ''' Instead of an IsNothing test, the getter touches the cached form's cmdClose button and
      ''' rebuilds the form if that access throws for any reason.
      ''' </summary>
      Public ReadOnly Property FxnClient() As frmFxnClient
            Get
                  Try
                        ' Assigning the caption to itself leaves it unchanged; the statement only
                        ' forces the member access. When the field is Nothing, that access throws,
                        ' and the Catch turns the failure into a new instance.
                        mfrmFxnClient.cmdClose.Text = mfrmFxnClient.cmdClose.Text
                    Catch ex As Exception
                        ' Every exception type is caught, so any failure of the probe, not only a
                        ' missing instance, ends with a fresh form replacing the old reference.
                        mfrmFxnClient = New frmFxnClient
                    End Try
                  FxnClient = mfrmFxnClient
            End Get
      End Property
      ''' <summary>
      ''' Always constructs a new form and overwrites the cache, even when one already exists.
      ''' Afterwards FxnClient returns the new instance, and this class no longer holds the old one.
      ''' </summary>
      Public ReadOnly Property FxnClientNew() As frmFxnClient
            Get
                  mfrmFxnClient = New frmFxnClient
                  FxnClientNew = mfrmFxnClient
            End Get
      End Property
      Public Property FxnClientLoaded() As Boolean
            Get
                  ' Checks only that the field is non-Nothing and skips the cmdClose probe, so it
                  ' can read True for an instance that FxnClient would replace.
                  FxnClientLoaded = Not IsNothing (mfrmFxnClient)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmFxnClient) Then
                        mfrmFxnClient = New frmFxnClient
                  ElseIf Not value And Not IsNothing (mfrmFxnClient) Then 
                        mfrmFxnClient = Nothing
                  End If
            End Set
      End Property

      Private mfrmHelp As frmHelp
      ''' <summary>
      ''' The lazy accessor gives every caller the same help form until HelpLoaded = False or
      ''' DestroyAllForms releases it.
      ''' </summary>
      Public ReadOnly Property Help() As frmHelp
            Get
                  If IsNothing (mfrmHelp) Then mfrmHelp = New frmHelp
                  Help = mfrmHelp
            End Get
      End Property
      Public Property HelpLoaded() As Boolean
            Get
                  HelpLoaded = Not IsNothing (mfrmHelp)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmHelp) Then
                        mfrmHelp = New frmHelp
                  ElseIf Not value And Not IsNothing (mfrmHelp) Then 
                        mfrmHelp = Nothing
                  End If
            End Set
      End Property

      Private mfrmNewVersion As frmNewVersion
      ''' <summary>
      ''' A single shared instance is created on first read; HelpLoaded and NewVersionLoaded are
      ''' independent of each other.
      ''' </summary>
      Public ReadOnly Property NewVersion() As frmNewVersion
            Get
                  If IsNothing (mfrmNewVersion) Then mfrmNewVersion = New frmNewVersion
                  NewVersion = mfrmNewVersion
            End Get
      End Property
      Public Property NewVersionLoaded() As Boolean
            Get
                  NewVersionLoaded = Not IsNothing (mfrmNewVersion)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmNewVersion) Then
                        mfrmNewVersion = New frmNewVersion
                  ElseIf Not value And Not IsNothing (mfrmNewVersion) Then 
                        mfrmNewVersion = Nothing
                  End If
            End Set
      End Property

      Private mfrmOpening As frmOpening
      ''' <summary>
      ''' The opening form is created lazily like the others; reading Opening during startup builds
      ''' it if nothing has yet.
      ''' </summary>
      Public ReadOnly Property Opening() As frmOpening
            Get
                  If IsNothing (mfrmOpening) Then mfrmOpening = New frmOpening
                  Opening = mfrmOpening
            End Get
      End Property
      Public Property OpeningLoaded() As Boolean
            Get
                  OpeningLoaded = Not IsNothing (mfrmOpening)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmOpening) Then
                        mfrmOpening = New frmOpening
                  ElseIf Not value And Not IsNothing (mfrmOpening) Then 
                        mfrmOpening = Nothing
                  End If
            End Set
      End Property

      Private mfrmQuery As frmQuery
      ''' <summary>
      ''' Returns the cached query form, creating it only when the field is Nothing.
      ''' </summary>
      Public ReadOnly Property Query() As frmQuery
            Get
                  If IsNothing (mfrmQuery) Then mfrmQuery = New frmQuery
                  Query = mfrmQuery
            End Get
      End Property
      Public Property QueryLoaded() As Boolean
            Get
                  QueryLoaded = Not IsNothing (mfrmQuery)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmQuery) Then
                        mfrmQuery = New frmQuery
                  ElseIf Not value And Not IsNothing (mfrmQuery) Then 
                        mfrmQuery = Nothing
                  End If
            End Set
      End Property

      Private mfrmRefMaker As frmRefMaker
      ''' <summary>
      ''' Lazy accessor for the reference maker form, following the same create-once, reuse-after
      ''' rule.
      ''' </summary>
      Public ReadOnly Property RefMaker() As frmRefMaker
            Get
                  If IsNothing (mfrmRefMaker) Then mfrmRefMaker = New frmRefMaker
                  RefMaker = mfrmRefMaker
            End Get
      End Property
      Public Property RefMakerLoaded() As Boolean
            Get
                  RefMakerLoaded = Not IsNothing (mfrmRefMaker)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmRefMaker) Then
                        mfrmRefMaker = New frmRefMaker
                  ElseIf Not value And Not IsNothing (mfrmRefMaker) Then 
                        mfrmRefMaker = Nothing
                  End If
            End Set
      End Property

      Private mfrmRequestResponse As frmRequestResponse
      ''' <summary>
      ''' Returns the one cached request and response form, building it on first use.
      ''' </summary>
      Public ReadOnly Property RequestResponse() As frmRequestResponse
            Get
                  If IsNothing (mfrmRequestResponse) Then mfrmRequestResponse = New frmRequestResponse
                  RequestResponse = mfrmRequestResponse
            End Get
      End Property
      Public Property RequestResponseLoaded() As Boolean
            Get
                  RequestResponseLoaded = Not IsNothing (mfrmRequestResponse)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmRequestResponse) Then
                        mfrmRequestResponse = New frmRequestResponse
                  ElseIf Not value And Not IsNothing (mfrmRequestResponse) Then 
                        mfrmRequestResponse = Nothing
                  End If
            End Set
      End Property

      Private mfrmRolesEdit As frmRolesEdit
      ''' <summary>
      ''' Returns the cached roles editor, creating it when no instance is held.
      ''' </summary>
      Public ReadOnly Property RolesEdit() As frmRolesEdit
            Get
                  If IsNothing (mfrmRolesEdit) Then mfrmRolesEdit = New frmRolesEdit
                  RolesEdit = mfrmRolesEdit
            End Get
      End Property
      Public Property RolesEditLoaded() As Boolean
            Get
                  RolesEditLoaded = Not IsNothing (mfrmRolesEdit)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmRolesEdit) Then
                        mfrmRolesEdit = New frmRolesEdit
                  ElseIf Not value And Not IsNothing (mfrmRolesEdit) Then 
                        mfrmRolesEdit = Nothing
                  End If
            End Set
      End Property

      Private mfrmSqlSelectMaker As frmSqlSelectMaker
      ''' <summary>
      ''' Lazy accessor; the SQL select maker form is built only on first read.
      ''' </summary>
      Public ReadOnly Property SqlSelectMaker() As frmSqlSelectMaker
            Get
                  If IsNothing (mfrmSqlSelectMaker) Then mfrmSqlSelectMaker = New frmSqlSelectMaker
                  SqlSelectMaker = mfrmSqlSelectMaker
            End Get
      End Property
      Public Property SqlSelectMakerLoaded() As Boolean
            Get
                  SqlSelectMakerLoaded = Not IsNothing (mfrmSqlSelectMaker)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmSqlSelectMaker) Then
                        mfrmSqlSelectMaker = New frmSqlSelectMaker
                  ElseIf Not value And Not IsNothing (mfrmSqlSelectMaker) Then 
                        mfrmSqlSelectMaker = Nothing
                  End If
            End Set
      End Property

      Private mfrmTransformsRegister As frmTransformsRegister
      ''' <summary>
      ''' Returns the cached transforms register form, created on first access.
      ''' </summary>
      Public ReadOnly Property TransformsRegister() As frmTransformsRegister
            Get
                  If IsNothing (mfrmTransformsRegister) Then mfrmTransformsRegister = New frmTransformsRegister
                  TransformsRegister = mfrmTransformsRegister
            End Get
      End Property
      Public Property TransformsRegisterLoaded() As Boolean
            Get
                  TransformsRegisterLoaded = Not IsNothing (mfrmTransformsRegister)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmTransformsRegister) Then
                        mfrmTransformsRegister = New frmTransformsRegister
                  ElseIf Not value And Not IsNothing (mfrmTransformsRegister) Then 
                        mfrmTransformsRegister = Nothing
                  End If
            End Set
      End Property

      Private mfrmVersXDSCompare As frmVersXDSCompare
      ''' <summary>
      ''' Lazy accessor for the comparison form, one shared instance per loader.
      ''' </summary>
      Public ReadOnly Property VersXDSCompare() As frmVersXDSCompare
            Get
                  If IsNothing (mfrmVersXDSCompare) Then mfrmVersXDSCompare = New frmVersXDSCompare
                  VersXDSCompare = mfrmVersXDSCompare
            End Get
      End Property
      Public Property VersXDSCompareLoaded() As Boolean
            Get
                  VersXDSCompareLoaded = Not IsNothing (mfrmVersXDSCompare)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmVersXDSCompare) Then
                        mfrmVersXDSCompare = New frmVersXDSCompare
                  ElseIf Not value And Not IsNothing (mfrmVersXDSCompare) Then 
                        mfrmVersXDSCompare = Nothing
                  End If
            End Set
      End Property

      Private mfrmViewBox As frmViewBox
      ''' <summary>
      ''' Returns the one cached view box form, building it when the field is empty.
      ''' </summary>
      Public ReadOnly Property ViewBox() As frmViewBox
            Get
                  If IsNothing (mfrmViewBox) Then mfrmViewBox = New frmViewBox
                  ViewBox = mfrmViewBox
            End Get
      End Property
      Public Property ViewBoxLoaded() As Boolean
            Get
                  ViewBoxLoaded = Not IsNothing (mfrmViewBox)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmViewBox) Then
                        mfrmViewBox = New frmViewBox
                  ElseIf Not value And Not IsNothing (mfrmViewBox) Then 
                        mfrmViewBox = Nothing
                  End If
            End Set
      End Property

      Private mfrmViewComplXDS As frmViewComplXDS
      ''' <summary>
      ''' Lazy accessor for the complete view form, with the same create-once rule.
      ''' </summary>
      Public ReadOnly Property ViewComplXDS() As frmViewComplXDS
            Get
                  If IsNothing (mfrmViewComplXDS) Then mfrmViewComplXDS = New frmViewComplXDS
                  ViewComplXDS = mfrmViewComplXDS
            End Get
      End Property
      Public Property ViewComplXDSLoaded() As Boolean
            Get
                  ViewComplXDSLoaded = Not IsNothing (mfrmViewComplXDS)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmViewComplXDS) Then
                        mfrmViewComplXDS = New frmViewComplXDS
                  ElseIf Not value And Not IsNothing (mfrmViewComplXDS) Then 
                        mfrmViewComplXDS = Nothing
                  End If
            End Set
      End Property

      ''' <summary>
      ''' A flag stored beside the wizard. It is reset to False only when WizardLoaded is set False
      ''' while a wizard is cached; DestroyAllForms, or a False set with no wizard cached, leaves it
      ''' unchanged.
      ''' </summary>
      Private mblnWizardStopEvent As Boolean
      Private mfrmWizard As frmWizard
      ''' <summary>
      ''' Only this accessor calls InitializeWizard, and only on the read that creates the instance;
      ''' later reads return the form without initializing it again.
      ''' </summary>
      Public ReadOnly Property Wizard() As frmWizard
            Get
                  If IsNothing (mfrmWizard) Then
                        mfrmWizard = New frmWizard
                        ' Runs right after construction, so the caller's first use already sees an
                        ' initialized wizard.
                        mfrmWizard.InitializeWizard()
        End If
                  Wizard = mfrmWizard
            End Get
      End Property
      Public Property WizardLoaded() As Boolean
            Get
                  WizardLoaded = Not IsNothing (mfrmWizard)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmWizard) Then
                        ' This path creates the wizard without calling InitializeWizard. Because
                        ' the field is then non-Nothing, a later Wizard read returns that instance
                        ' without initializing it either.
                        mfrmWizard = New frmWizard
                  ElseIf Not value And Not IsNothing (mfrmWizard) Then 
                        mfrmWizard = Nothing
                        ' Clearing the flag together with the wizard means a wizard created
                        ' afterwards starts with WizardStopEvent False.
                        mblnWizardStopEvent = False
                  End If
            End Set
      End Property
      ''' <summary>
      ''' A plain get and set of the flag. Nothing else in this class reads it, so its meaning comes
      ''' from the callers that set and test it.
      ''' </summary>
      Public Property WizardStopEvent() As Boolean
            Get
                  WizardStopEvent = mblnWizardStopEvent
            End Get
            Set(ByVal value As Boolean)
                  mblnWizardStopEvent = value
            End Set
      End Property

      Private mfrmXdsDsgSetts As frmXdsDsgSetts
      ''' <summary>
      ''' Returns the cached design settings form, creating it lazily like the other accessors.
      ''' </summary>
      Public ReadOnly Property XdsDsgSetts() As frmXdsDsgSetts
            Get
                  If IsNothing (mfrmXdsDsgSetts) Then mfrmXdsDsgSetts = New frmXdsDsgSetts
                  XdsDsgSetts = mfrmXdsDsgSetts
            End Get
      End Property
      Public Property XdsDsgSettsLoaded() As Boolean
            Get
                  XdsDsgSettsLoaded = Not IsNothing (mfrmXdsDsgSetts)
            End Get
            Set(ByVal value As Boolean)
                  If value And IsNothing (mfrmXdsDsgSetts) Then
                        mfrmXdsDsgSetts = New frmXdsDsgSetts
                  ElseIf Not value And Not IsNothing (mfrmXdsDsgSetts) Then 
                        mfrmXdsDsgSetts = Nothing
                  End If
            End Set
      End Property

      ''' <summary>
      ''' Releases the references to all twenty-five cached forms in one step, so the next read of
      ''' any accessor builds a new instance. It does not touch mstrATPUserId or
      ''' mblnWizardStopEvent, and it does not close or dispose the forms.
      ''' </summary>
      Public Sub DestroyAllForms()
            mfrmAbout = Nothing
            mfrmActionTest = Nothing
            mfrmActResCheckSett = Nothing
            mfrmActStep = Nothing
            mfrmActVarOptions = Nothing
            mfrmAppSettsDetail = Nothing
            mfrmCmpAnalyse = Nothing
            mfrmDocAndRoles = Nothing
            mfrmErrorView = Nothing
            mfrmExprRecognize = Nothing
            mfrmFxnClient = Nothing
            mfrmHelp = Nothing
            mfrmNewVersion = Nothing
            mfrmOpening = Nothing
            mfrmQuery = Nothing
            mfrmRefMaker = Nothing
            mfrmRequestResponse = Nothing
            mfrmRolesEdit = Nothing
            mfrmSqlSelectMaker = Nothing
            mfrmTransformsRegister = Nothing
            mfrmVersXDSCompare = Nothing
            mfrmViewBox = Nothing
            mfrmViewComplXDS = Nothing
            mfrmWizard = Nothing
            mfrmXdsDsgSetts = Nothing
      End Sub

      ''' <summary>
      ''' Every field is already Nothing at construction, so this call leaves the cache empty: a new
      ''' loader always starts with no forms created.
      ''' </summary>
      Public Sub New()
            'Defaults
            Call DestroyAllForms()
      End Sub

End Class
