Imports MSXML2

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmXdsDesigner
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' ToolTip1 is Public and not WithEvents, so no Handles clause can bind to its events. Other
    ''' code can reach it directly.
    ''' </summary>
    Public ToolTip1 As ToolTip
    Friend WithEvents mniMainInsServiceNd As ToolStripMenuItem

    ''' <summary>
    ''' Reference fields start as Nothing. An insert issued before any target element is assigned
    ''' finds no parent here.
    ''' </summary>
    Private mobjAddParElm As IXMLDOMElement   ' xml element which serves as target of next inserting
    ''' <summary>
    ''' While True, scrolling is held back until the mouse button is released.
    ''' </summary>
    Private mblnOnMouseClick As Boolean    ' inhibits scrolling until mouse release
    ''' <summary>
    ''' This listbox keeps the focus while a menu is being loaded.
    ''' </summary>
    Private mobjListForMenu As ListBox     ' listbox keeping focus during menuloading
    ''' <summary>
    ''' Like every String field here, this starts as Nothing until assigned. The VB = operator
    ''' treats Nothing as equal to an empty string, but calling a member such as Length on it
    ''' throws. This field holds the id of the form this designer is attached to.
    ''' </summary>
    Private mstrOwnerDefRef As String      ' id del form al quale è associato questo designer
    Private mobjListForAdd As ListBox      ' listbox a cui fa riferimento il file da trascinare
    Private mobjPropsTipElm As IXMLDOMElement
    Private mblnSettLoaded As Boolean     ' caricate le impostazioni generali iniziali
    Private mblnAddFocused As Boolean     ' TRUE alla prima messa a fuoco dei text di inserimento
    ''' <summary>
    ''' This becomes True on a second edit of the Find XPath field. After that, one of the quick
    ''' offers must be taken. It is separate from mblnChngXPath, which is only True while the field
    ''' is being edited.
    ''' </summary>
    Private mblnFndXPthMod As Boolean     ' TRUE alla seconda eventuale modifica di Find XPath obbliga a prendere uno dei Quick offer
    Private mblnDefVisible As Boolean     ' attivare a SBD_MESSAGECLICK con selezione scritta in inglese
    ''' <summary>
    ''' The Short index fields range from -32768 to 32767 and start at 0. Zero is also the index of
    ''' the first property box, so a zero alone does not mean nothing is selected.
    ''' </summary>
    Private mintNewPropIdx As Short       ' indice proprietà attualmente selezionata in Add properties pannel
    Private mstrPropHelpRef As String     ' contentente Help Reference della proprietà attualmente in editing
    Private mstrNewPropName As String     ' nome della proprietà in add property
    Private mintFocusdProp As Short       ' indice proprietà sotto editing
    Private mblnChngXPath As Boolean      ' TRUE durante la modifica del campo XPath
    Private mblnOpenOnAdd As Boolean      ' TRUE quando il la finestra ADD deve aprirsi automaticamente
    Private mblnAnyQkoSel As Boolean      ' TRUE quando viene selezionata una proprietà che non sia azione e T
    Private mintFoundProp As Short        ' contiene l'indice della proprieta da trovare
    ''' <summary>
    ''' Despite its lng prefix, this is declared Short, with the same range as the other Short
    ''' indices.
    ''' </summary>
    Private mlngQkoTxtIdx As Short        ' indice proprietà focus in Value perGUI Quick Offer
    ''' <summary>
    ''' When True, suggestions appear at once, whatever mblnQkoVsble says.
    ''' </summary>
    Private mblnQkoNmBox As Boolean       ' TRUE per suggerire immediatamente, ignorando mblnQkoVsble
    Private mintSubPrIdx As Short         ' indice della proprietà sotto editing in GUI Quick Offer
    Private mintPropIdx As Short          ' indice della coppia xml:selezionato durante input
    Private mintItemIdx As Short          ' indice del nodo xml e definsci visualizzato
    Private mstrWorkFld As String         ' contiene il path della cartella di lavoro
    Private mstrHlpMode As String         ' mantiene il modo di pilotaggio della guida
    Private mstrQkoActn As String         ' mantiene il valore della proprietà action
    Private mintQkoAdd As Short           ' indice del puntatore alla prima voce di quick offer
    Private mblnUseQko As Boolean         ' dichiara se il QuickOffer può essere usato
    Private mintQkoSel As Short           ' indice del quick offer selezionato
    Private mintValSel As Short           ' mark inizio value selezionato
    Private mintValSLn As Short           ' lunghezza di value selezionato
    ''' <summary>
    ''' Key and character codes are kept as Short, which has room for every ASCII code and for the
    ''' Windows Forms key values.
    ''' </summary>
    Private mintAsciiV As Short           ' codice ascii di lTrim$()
    Private mintDelCod As Short           ' codice del tasto molto
    Private mintTabKey As Short           ' codice tasto tabulazione
    ''' <summary>
    ''' This holds the last character typed into a filterable list.
    ''' </summary>
    Private mintLstKC As Short            ' ultimo carattere inserito in una lista filtrabile
    '   le liste degli appoggi hanno le seguenti dimensioni:
    Private mobjSblNdLst As IXMLDOMNodeList
    Private mobjChdNdLst As IXMLDOMNodeList
    Private mobjBkmNdLst As IXMLDOMNodeList
    Private mobjFndNdLst As IXMLDOMNodeList
    Private mobjChgNdLst As IXMLDOMNodeList
    Private mobjQkoNdLst As IXMLDOMNodeList
    '   iSiblingBar  sblBar.Top
    '   iChildrBar   chdBar.Top        selezione XDS
    '   iChangedBar  chgBar.Top
    '   iFindBar     fndBar.Top
    '   iBookMkBar   bkmBar.Top
    Private Const mintSblToolHgh As Short = 0      ' Siblings toolbar height : superfluo
    Private Const mintChdToolHgh As Short = 0      ' Children toolbar height: superfluo
    Private Const mintFndToolHgh As Short = 51      ' Find toolbar height  sottratto a bordo
    Private Const mintChgToolHgh As Short = 0      ' Change toolbar height: superfluo
    Private Const mintBkmToolHgh As Short = 0      ' Bookmark toolbar heigh:
    Private Const mintBtmInfoHgh As Short = 76      ' Bottom Information toolbar heigh:
    ''' <summary>
    ''' This is a percentage. With 500 units of height, the help area gets 200 of them.
    ''' </summary>
    Private Const mintHlpPercBtm As Short = 40     ' % di altezza dedicata all'help
    Private Const mintToolBarHgh As Short = 56      ' toolbar height in twips
    Private Const mintWinHghtIdx As Short = 40     ' indice altezza finestra
    Private Const mintWinWdthIdx As Short = 12     ' indice larghezza finestra
    ''' <summary>
    ''' The left and right columns each take 11 units including the gap, 22 together.
    ''' </summary>
    Private Const mintLeftColarWd As Short = 11     ' colonna di sinistra più l'interspazio
    Private Const mintRighColarWd As Short = 11     ' colonna di destra più l'interspazio
    ''' <summary>
    ''' The minimum widths are 600 for the properties box, 120 for a list box, 905 for the toolbar
    ''' and 240 for the main menu.
    ''' </summary>
    Private Const mintMinPropsWd As Short = 600    ' larghezza minima box proprieta
    Private Const mintMinListsWd As Short = 120     ' larghezza minima box liste
    Private Const mintMinToolsWd As Short = 905     ' Toolbar width minimun
    Private Const mintMinMenuWdt As Short = 240     ' larghezza minima menu principale
    ''' <summary>
    ''' This is the standard width of 370 for a document definition. The padding below it adds 25
    ''' for the properties panel.
    ''' </summary>
    Private Const mintStdDefWdth As Short = 370     ' larghezza standard per snd documento
    Private Const mintStdDefPadding As Short = 25      ' larghezza standard pannello delle prop
    ''' <summary>
    ''' A separate flag is needed because mintTacked starts at 0, which is a valid property index.
    ''' Only this flag says whether any property is under observation.
    ''' </summary>
    Private mblnTacked As Boolean         ' TRUE la proprieta e sotto osservazione
    ''' <summary>
    ''' This is only meaningful while mblnTacked is True.
    ''' </summary>
    Private mintTacked As Short           ' proprieta sotto osservazione
    Private mstrTckRef As String          ' riferimento dell'elemento toccato
    ''' <summary>
    ''' This holds the timeout cycle currently in progress.
    ''' </summary>
    Private mintTimer As Short            ' ciclo di timeout in atto
End Class
