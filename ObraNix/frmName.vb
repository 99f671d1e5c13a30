Option Explicit On 

Imports BtrvAccessIxvaza
Imports System.Windows.Forms
Imports Ordercard

''' <summary>
''' Takes a table name of at most 8 uppercase characters. Callers read DialogResult, TischName,
''' tischsuche and Tischnummer.
''' </summary>
Public Class frmName

    'Variable für den Rückgabewert dieser Form
    Public TischName As String
    'Variable aus Pt frmName
    Private nextFreeTableNumberName As Integer
    'Bediener Kurzbezeichnung für eindeutige Zuordnung beim Insert
    Private bedkurz As String
    'Referenz auf das btrvAccess-Objekt aus Pt frmName
    Private btrv As BtrvAccessIxvaza.BtrvAccessIxvaza
    'Option ob Tisch mit "name" nur vom Bediener zu sehen sein soll
    Private nurEigeneTischeVisible As Boolean = False
    'Erzeugt from btrvAccess
    Public Tischnummer As Integer
    'Soll beim Schließen der frmName eine automatischen Tischsuche initiiert werden?
    Public tischsuche As Boolean

    ''' <summary>
    ''' SendKeys types into the focused control, so txtName must have focus before the key is sent.
    ''' </summary>
    Private Sub ctrlKeyBoard_UserKeyPressed(ByVal sender As Object, ByVal e As KeyboardClassLibrary.KeyboardEventArgs) Handles ctrlKeyBoard.UserKeyPressed
        txtName.Focus()
        If e.KeyboardKeyPressed = "{ENTER}" Then
            btnOK_Click(sender, New System.EventArgs)
        Else
            SendKeys.Send(e.KeyboardKeyPressed)
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        tischsuche = False
        DialogResult = Windows.Forms.DialogResult.OK                'Zeile für OK und cancel lösung
        TischName = Me.txtName.Text.Trim
        Me.Close()

    End Sub
    ''' <summary>
    ''' An OK with an empty box also yields an empty TischName, so callers must check DialogResult
    ''' to detect a cancel.
    ''' </summary>
    Private Sub btnAbbrechen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        TischName = ""
        Me.Close()
    End Sub
    ''' <summary>
    ''' The caret goes to the end so the next key from the on-screen keyboard appends. A ninth typed
    ''' character is removed again.
    ''' </summary>
    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        txtName.Select(txtName.Text.Length, 0)
        If txtName.Text.Length > 8 Then
            txtName.Text = txtName.Text.Remove(txtName.Text.Length - 1, 1)
        End If
        txtName.Text = txtName.Text.ToUpper()
    End Sub

    ''' <summary>
    ''' Focus does not stick before the form is visible, so Shown sets it again.
    ''' </summary>
    Private Sub frmName_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtName.Focus()
        txtName.Text = ""
        txtName.Focus()
    End Sub

    Private Sub frmName_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown


        txtName.Focus()

    End Sub

    'Konstruktor benötigt eine Referenz auf das btrvAccess-Objekt, den Bedienernamen und die nexttischnummer
    Public Sub New(ByVal nextFreeTableNumber As Integer, ByVal btrvAccess As BtrvAccessIxvaza.BtrvAccessIxvaza, _
                   ByVal bediener As String, ByVal nureigeneti As Boolean)

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        ' A nextFreeTableNumber of 0 or less skips the duplicate check in the automatic search.
        btrv = btrvAccess
        bedkurz = bediener
        nextFreeTableNumberName = nextFreeTableNumber
        nurEigeneTischeVisible = nureigeneti
    End Sub
    ''' <summary>
    ''' btrv stays Nothing here. The automatic search then skips the btrv call because
    ''' nextFreeTableNumberName is 0.
    ''' </summary>
    Sub New()
        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub
    Public Sub InitializeText()
        btnOK.Text = clsTransTischplan.clsTrans.TransText(1045)
        btnAbbrechen.Text = clsTransTischplan.clsTrans.TransText(1061)
        Label1.Text = clsTransTischplan.clsTrans.TransText(1056)
    End Sub

    Private Sub ctrlKeyBoard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctrlKeyBoard.Load

    End Sub

    ''' <summary>
    ''' Escape and Enter from a physical keyboard act like the Abbrechen and OK buttons.
    ''' </summary>
    Private Sub txtName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtName.KeyDown
        If e.KeyCode = Keys.Escape Then
            btnAbbrechen_Click(sender, New System.EventArgs)
        End If
        If e.KeyCode = Keys.Enter Then
            btnOK_Click(sender, New System.EventArgs)
        End If
    End Sub

    'Button Automatische Tischsuche
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTischsuche.Click

        'Prüfung, ob der eingebene Name  bereits als Tisch- oder Gastname vergeben ist:

        If txtName.Text.Length > 0 Then
            ' An empty name skips this block, leaving Tischnummer unchanged while the search is
            ' still triggered.
            If nextFreeTableNumberName > 0 Then
                Dim checkref As Integer
                'Prüfe auf gleichen Namen
                'Objektzugriff-Referenz einer objektvariablen: btrv, Methode und Aufruf
                checkref = btrv.CheckTiKeNameTablenr(nextFreeTableNumberName, bedkurz, _
                                                     Me.txtName.Text.Trim, nurEigeneTischeVisible)        ' checking for double name ... 
                ' -1 means the table name is taken, -2 that a guest name is taken and 0 an error.
                ' A positive value is the table number. Any other negative value clears the box
                ' without a message. The dialog stays open in all these cases.
                If checkref <= 0 Then
                    If checkref = -1 Then
                        MessageBox.Show("Es wurde bereits ein Tisch mit diesem Namen vergeben!")
                    End If
                    If checkref = -2 Then
                        MessageBox.Show("Es wurde bereits ein Gast mit dieser Bezeichnung angelegt!")
                    End If
                    If checkref = 0 Then
                        MessageBox.Show("Es ist ein Fehler aufgetreten! Bitte verständigen sie ihren Händler")
                    End If
                    txtName.Focus()                                 'Focus wieder auf textname
                    txtName.Text = ""
                    txtName.Focus()
                    Exit Sub                                        'If Name doppelt -> exit sub
                Else
                    'aktuelle Tischnummer
                    Tischnummer = checkref
                End If
            Else
                Tischnummer = 0
            End If
        End If

        'Aufruf als Trigger für automatische Tischsuche
        tischsuche = True

        ' This closes like OK, but with tischsuche True and Tischnummer set from the check.
        DialogResult = Windows.Forms.DialogResult.OK
        TischName = Me.txtName.Text.Trim
        Me.Close()

    End Sub
End Class
