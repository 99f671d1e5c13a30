' Declares the state of a Windows Forms form: its designer controls, three public events, two
' Win32 imports for window placement and pixel copying, and the connection, data adapters, data
' sets and scalar fields its code keeps between calls. Rows reach the form through the shared
' PsqlConnection and the PsqlDataAdapter fields, and land in the DataSet and DataTable pairs
' declared beside them. Reference-typed fields declared without New start as Nothing, so any code
' that reads them has to run after they are assigned.
Imports System
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Drawing.Drawing2D
Imports DorraVo
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Ordercard
Imports Reservierung
Imports BtrvAccessIxvaza
Imports System.Net.Sockets
Imports Pervasive.Data.SqlClient


Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Referenz zur Reservierungs-Maske
    ''' </summary>
    ''' <remarks></remarks>
    Private frmRes As frmMain

    ''' <summary>
    ''' Declared Private WithEvents, so it can still be the target of Handles clauses inside this
    ''' class, but other code in the assembly cannot reach it directly.
    ''' </summary>
    Private WithEvents btnLock As System.Windows.Forms.Button


    ''' <summary>
    ''' A RaiseEvent on an event with no attached handler does nothing, so raising these is harmless
    ''' when no listener has subscribed.
    ''' </summary>
    Public Event ReserierungLoaded As ReserierungLoadedEventHandler
    Public Event ReserierungClosed As ReserierungClosedEventHandler
    Public Event ReservierungStart As ReservierungStartEventHandler

    ''' <summary>
    ''' Standard designer container; disposing it also disposes every component that was added to
    ''' it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend makes the controls reachable from anywhere in the assembly. WithEvents means
    ''' assigning a new control to the field moves any Handles-based handlers from the old control
    ''' to the new one.
    ''' </summary>
    Friend WithEvents btnErzeugen As System.Windows.Forms.Button
    Friend WithEvents btnVerschieben As System.Windows.Forms.Button
    Friend WithEvents btnBeenden As System.Windows.Forms.Button
    Friend WithEvents btnRunderButton As System.Windows.Forms.Button
    Friend WithEvents btnVeraendern As System.Windows.Forms.Button
    Friend WithEvents cmdAbbrechen As System.Windows.Forms.Button
    Friend WithEvents rbNormal As System.Windows.Forms.RadioButton
    Friend WithEvents rbFlach As System.Windows.Forms.RadioButton
    Friend WithEvents chkBezeichnung As System.Windows.Forms.CheckBox
    Friend WithEvents cmdLoeschen As System.Windows.Forms.Button
    Friend WithEvents btnFarbauswahl As System.Windows.Forms.Button
    Friend WithEvents lblAktuelleFarbe As System.Windows.Forms.Label
    Friend WithEvents lblZweiteFarbe As System.Windows.Forms.Label
    Friend WithEvents btnTischnummer As System.Windows.Forms.Button
    Friend WithEvents btnRaumloeschen As System.Windows.Forms.Button
    Friend WithEvents btnRaumanlegen As System.Windows.Forms.Button
    Friend WithEvents btnAufheben As System.Windows.Forms.Button
    Friend WithEvents btnKommatische As System.Windows.Forms.Button
    Friend WithEvents lblBediener As System.Windows.Forms.Label
    Friend WithEvents pnlRaum As System.Windows.Forms.Panel
    Friend WithEvents pnlTisch As System.Windows.Forms.Panel
    Friend WithEvents btnTischgestaltung As System.Windows.Forms.Button
    Friend WithEvents btnRaumgestaltung As System.Windows.Forms.Button
    Friend WithEvents btnRaumbeenden As System.Windows.Forms.Button
    Friend WithEvents txtHoehe As System.Windows.Forms.TextBox
    Friend WithEvents txtLaenge As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents btnWinkel As System.Windows.Forms.Button
    Friend WithEvents txtWinkel As System.Windows.Forms.TextBox
    Friend WithEvents btnTextanlegen As System.Windows.Forms.Button
    Friend WithEvents btnTextverschieben As System.Windows.Forms.Button
    Friend WithEvents btnTextloeschen As System.Windows.Forms.Button
    Friend WithEvents txtText As System.Windows.Forms.TextBox
    Friend WithEvents chkFett As System.Windows.Forms.CheckBox
    Friend WithEvents chkKursiv As System.Windows.Forms.CheckBox
    Friend WithEvents chkTextdrehen As System.Windows.Forms.CheckBox
    Friend WithEvents btnBitmapanlegen As System.Windows.Forms.Button
    Friend WithEvents btnBitmaploeschen As System.Windows.Forms.Button
    Friend WithEvents btnBitmapverschieben As System.Windows.Forms.Button
    Friend WithEvents btnBitmapveraendern As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnKartei As System.Windows.Forms.Button
    Friend WithEvents btnZimmer As System.Windows.Forms.Button
    Friend WithEvents btnChip As System.Windows.Forms.Button
    Friend WithEvents btnFunktionen As System.Windows.Forms.Button
    Friend WithEvents btnRAUMbenennen As System.Windows.Forms.Button
    Friend WithEvents btnPseudotische As System.Windows.Forms.Button
    Friend WithEvents btnAbbrechen As System.Windows.Forms.Button

    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnTEloeschen As System.Windows.Forms.Button
    Friend WithEvents btnTE9 As System.Windows.Forms.Button
    Friend WithEvents btnTE8 As System.Windows.Forms.Button
    Friend WithEvents btnTE6 As System.Windows.Forms.Button
    Friend WithEvents btnTE5 As System.Windows.Forms.Button
    Friend WithEvents btnTE4 As System.Windows.Forms.Button
    Friend WithEvents btnTE3 As System.Windows.Forms.Button
    Friend WithEvents btnTE2 As System.Windows.Forms.Button
    Friend WithEvents btnTE1 As System.Windows.Forms.Button
    Friend WithEvents btnTEKomma As System.Windows.Forms.Button
    Friend WithEvents btnTE0 As System.Windows.Forms.Button
    Friend WithEvents lblUhrz As System.Windows.Forms.Label
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handler may touch controls
    ''' directly.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnRInfo As System.Windows.Forms.Button
    Friend WithEvents btnReservierung As System.Windows.Forms.Button
    Friend WithEvents ListViewBons As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnListView As System.Windows.Forms.Panel
    Friend WithEvents btnCopyTisch As System.Windows.Forms.Button
    Friend WithEvents btnTischkopieren As System.Windows.Forms.Button
    Friend WithEvents btnOrdercard As System.Windows.Forms.Button
    Friend WithEvents btnSofortRes As System.Windows.Forms.Button
    ''' <summary>
    ''' DoWork runs on a thread-pool thread and must not touch controls. When the worker is started
    ''' from the UI thread, ProgressChanged and RunWorkerCompleted come back on that thread.
    ''' </summary>
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker

    Friend WithEvents btnInfo As System.Windows.Forms.Button

    ''' <summary>
    ''' Returns nonzero on success. wFlags takes the SWP_ constants below combined with Or; for
    ''' example, SWP_NOMOVE Or SWP_NOSIZE gives &amp;H3, which keeps both the position and the size.
    ''' </summary>
    Private Declare Function SetWindowPos Lib "user32.dll" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    ''' <summary>
    ''' Copies a rectangle of pixels from the source device context to the destination device
    ''' context; dwRop selects how source and destination pixels are combined.
    ''' </summary>
    Private Declare Function BitBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal hdcSrc As IntPtr, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal dwRop As Integer) As Boolean

    ''' <summary>
    ''' SWP_SHOWWINDOW and SWP_HIDEWINDOW are opposite requests, so a single call passes at most one
    ''' of them.
    ''' </summary>
    Const SWP_SHOWWINDOW As Integer = &H40
    Const SWP_HIDEWINDOW As Integer = &H80
    Const SWP_NOMOVE As Integer = &H2
    Const SWP_NOSIZE As Integer = &H1
#End Region

    Public sqlConnTP As clsSQLConnection
    ''' <summary>
    ''' Nothing until an array is assigned; code calling UBound or Length on it beforehand throws.
    ''' </summary>
    Public AlleTischnummern() As String
    ''' <summary>
    ''' Shared, so there is one slot for all instances of the form, and each assignment replaces the
    ''' reference seen by every caller.
    ''' </summary>
    Public Shared Tischplan As frmTischplanPVSW
    ''' <summary>
    ''' Tischnummer, die aus anderen Programmen bekannt ist.
    ''' </summary>
    ''' <remarks></remarks>
    Public Tischnummer_GALRETOR As Long
    Public OrdercardID As String
    ''' <summary>
    ''' Tischnummer, die in den Funktionstasten hinterlegt ist
    ''' </summary>
    ''' <remarks></remarks>
    Public Tischnummer_Fkt_GALRETOR As Long
    ''' <summary>
    ''' Raumnummer, die in aus anderern Funktionen übergeben wird
    ''' </summary>
    ''' <remarks></remarks>
    Public Raumnummer_GALRETOR As Integer
    ''' <summary>
    ''' Long like the other GALRETOR numbers; its default is 0.
    ''' </summary>
    Public Rechnungstraeger_GALRETOR As Long
    Public aktueller_Bediener As String 'Bediener in Reservierung
    Public aktueller_BedienerOrig As String 'Bediener in der IxvaZa
    Public Bediener_ZZ As String
    Public aktueller_Bediener2 As String
    Public bediener_bons As String

    Public txtBonst1 As String
    Public txtBonst2 As String
    Public txtBonst3 As String
    ''' <summary>
    ''' Long, like the other GALRETOR numbers, so narrowing it to Integer can overflow.
    ''' </summary>
    Public Bonsteuerung As Long

    ''' <summary>
    ''' In VB both names take the trailing As String, so both are String and start as Nothing.
    ''' </summary>
    Private psqlServer, psqlDatabase As String
    Private fName As frmName

    ''' <summary>
    ''' Plain Private without WithEvents, so Handles clauses cannot bind to it; events on the
    ''' referenced button need AddHandler.
    ''' </summary>
    Private vglButtonZimmer As System.Windows.Forms.Button
    Private vglZimmeraktiv As Boolean
    Private Kassen_verzeichnis As String 'Zur Übernahme von ...\wwwroot
    Private pnlRaumL, pnlRaumT As Integer

    Private XAnfang As Integer
    Private YAnfang As Integer
    Private XEnde As Integer
    Private YEnde As Integer
    Private BXAnfang As Integer
    Private BYAnfang As Integer
    Private TischplanLeft As Integer 'linker Rand im TischplanPanel
    Private TischplanTop As Integer 'oberer Rand im TischplanPanel
    Private buttonXPos, buttonYPos As Integer
    Public cRow As DataRow
    Private startX As Integer
    Private startY As Integer
    Private endX As Integer '15.05.2024
    Private endY As Integer
    Private GleicherRaum As Integer
    Private bHeight As Integer 'Buttonhöhe
    Private bWidth As Integer
    ''' <summary>
    ''' Double keeps fractional factors. If a product is converted back with CInt, halves round to
    ''' even, so 2.5 becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Private FaktorAufloesungX As Double
    Private FaktorAufloesungY As Double
    Private XAufloesung As Double
    Private YAufloesung As Double
    Private lstZimmerindex As Integer
    Private Komma_Tischname As String


    ''' <summary>
    ''' Created without New, unlike hashButtons, so it is Nothing until assigned. Hashtable compares
    ''' boxed keys by type as well as value, so Integer 5 and Long 5 are two different keys.
    ''' </summary>
    Private hashbelegteTische As Hashtable


    Private aktuellgedrueckterZimmerbutton As Integer

    Private zButtonWidth As Integer
    Private zButtonHeight As Integer

    Private AnzahlZimmer_gesamt As Integer
    Private AnzahlBelegtetische_gesamt As Integer
    Private aktuelleZimmerbuttonnummer As Integer

    ''' <summary>
    ''' Color is a structure, so all four fields start as Color.Empty rather than Nothing.
    ''' </summary>
    Private origForecolor As Color
    Private origBackColor As Color
    Private origRaumForecolor As Color
    Private origRaumBackcolor As Color
    Private belegterTischgastname As String
    Private bScreen As Boolean
    ''' <summary>
    ''' Both names are Integer, because the single As applies to the whole list.
    ''' </summary>
    Private psZeile, psSeite As Integer
    Private bnRekorr As Boolean
    Private lblSchrift As Single
    Private TeilungsTischnummer As Long

    ''' <summary>
    ''' Both are Long; assigning a Long to an Integer field narrows it and can overflow above
    ''' 2147483647.
    ''' </summary>
    Private xx, yy As Long
    'Bei Info der "substituierten Tische" durch die Caddy-Oberfläche (Variablen im Reservierungstisch anlegen)
    Private MitBelegteTischeStarten As Boolean
    Public TischName As String
    Public bnTischnameInsert As Boolean
    Private Vollbild As Boolean
    ''' <summary>
    ''' Both names are Boolean and start as False.
    ''' </summary>
    Private nurEigeneTiChecked, nurEigeneTiVisible As Boolean

    Private TimeoutTischeGelb As Integer
    Private WSNR As String
    Private isTischplanLaden As Boolean

    Public isReservierung As Boolean
    Private useZimmer As Boolean

    Public bonsListVisible As Boolean

    ''' <summary>
    ''' An unassigned Date holds Date.MinValue, so comparing against it before assignment matches
    ''' every real date as later.
    ''' </summary>
    Public isResVglDate As Date
    Public ResInfoButtonColor As Color
    Public telvevexAccess As BtrvAccessIxvaza.BtrvAccessIxvaza
    Public resHandler As ReservationHandler
    ''' <summary>
    ''' Created together with the form, so it is never Nothing at first, unlike hashbelegteTische.
    ''' </summary>
    Public hashButtons As New Hashtable
    Private bonsPoint As Point
    Private bonDatum As String
    ''' <summary>
    ''' Nothing until assigned. The Icon objects it holds own native handles and are freed only when
    ''' each one is disposed.
    ''' </summary>
    Private icoList As List(Of Icon)
    Private hashIcos As New Hashtable

    Private OrdercardForm As frmOrdercard

    Private isLockButtonOnOff As Boolean
    Private hashErlaubteRaueme As New Hashtable

    Private NeuerRunderButton As OvalButton
    Private MoveMouseDown As Boolean
    ''' <summary>
    ''' Both are Single, keeping fractional mouse offsets.
    ''' </summary>
    Private MoveX, MoveY As Single

    ''' <summary>
    ''' Shared by every instance of the form, so opening, closing or disposing it through one
    ''' instance changes it for all of them.
    ''' </summary>
    Private Shared connButtonTP As PsqlConnection
    ''' <summary>
    ''' Every name in this statement is a PsqlDataAdapter; each starts as Nothing until it is
    ''' created.
    ''' </summary>
    Private allgemeinerDa,
            buttonDa,
            raumDa,
            TischzusammenDA,
            LabelDA,
            bmpDA,
            belegteTischeDA,
            belegteTischeTeilDA As PsqlDataAdapter
    Private dsAllgemein As DataSet
    ''' <summary>
    ''' Public, so code outside the form can read or replace the table held in this field.
    ''' </summary>
    Public dtAllgemein As DataTable
    Private TischevernachlaessigtDA As PsqlDataAdapter
    Private eingecheckteZimmerDA As PsqlDataAdapter
    Private ZimmerzuordnungDA As PsqlDataAdapter
    Private StammgaesteDA As PsqlDataAdapter
    Private UebungskellnerDA As PsqlDataAdapter
    Private dsButtonsAuslesen As DataSet
    Private dtButtonsAuslesen As DataTable
    Private dsRaumAuslesen As DataSet
    Private dtRaumAuslesen As DataTable
    Private TischzusammenDS As DataSet
    Private TischzusammenDT As DataTable
    Private LabelDS As DataSet
    Private LabelDT, LabelDTAllg As DataTable
    Private bmpDS As DataSet
    Private bmpDT As DataTable
    Private belegteTischeDS As DataSet
    Private belegteTischeDT As DataTable
    ''' <summary>
    ''' Despite the suffix, this is an Integer with a default of 0, not a DataTable.
    ''' </summary>
    Public vglbelegteTischeDT As Integer
    Private belegteTischeTeilDS As DataSet
    Private belegteTischeTeilDT As DataTable
    Private TischevernachlaessigtDS As DataSet
    Private TischevernachlaessigtDT As DataTable
    Private eingecheckteZimmerDS As DataSet
    Private eingecheckteZimmerDT As DataTable
    Private StammgaesteDS As DataSet
    Private StammgaesteDT As DataTable
    Private UebungskellnerDS As DataSet
    Private UebungskellnerDT As DataTable
    Private ZimmerzuordnungDS As DataSet
    Private ZimmerzuordnungDT As DataTable
    Private ReservierungDT As DataTable
    Private ResList As Hashtable
    ''' <summary>
    ''' Nothing until created; Add on it before assignment throws NullReferenceException.
    ''' </summary>
    Private ResList2 As List(Of ReservationData)

    ''' <summary>
    ''' A Bitmap holds GDI+ resources, so an old image has to be disposed before the field is given
    ''' a new one.
    ''' </summary>
    Private formImage As Bitmap
    ''' <summary>
    ''' SRCCOPY is the BitBlt raster operation that copies source pixels to the destination
    ''' unchanged.
    ''' </summary>
    Private Const SRCCOPY As Integer = &HCC0020

End Class
