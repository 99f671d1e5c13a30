' Shows guest text, name and room number in a form that scales to the screen. After
' InitializeComponent, Resize_urspruenglich records the design layout of every control, recursing
' into nested ones, into ControlArray. Maximieren then multiplies the form size by the clsFaktor
' factors and calls Resize_Controls for each recorded control, which finds it by name and applies
' the scaled layout and font. Recording has to come before scaling; otherwise the stored values
' would already be scaled.
Imports Ordercard
Public Class frmGastinfo
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        xx = Me.ClientSize.Width
        yy = Me.ClientSize.Height
        Resize_urspruenglich(Me, xx, yy)
        Maximieren()

    End Sub

    'new : Gastdaten aus der Settings der Maske übergeben
    Public Sub New(ByVal gastText As String, ByVal gastName As String, ByVal gastZimmer As Double)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        xx = Me.ClientSize.Width
        yy = Me.ClientSize.Height
        Resize_urspruenglich(Me, xx, yy)
        Maximieren()
        lblGastinfo.Text = gastText
        ' Example: name "Guest" and room 12 give "Guest", a line break, then "Zimmer: 12".
        lblGastname.Text = "" & gastName & "" & Environment.NewLine & "Zimmer: " & gastZimmer & ""
    End Sub

    ' Variable für Maskengrösse
    Dim ControlArray(6, 0) As String
    Dim xx, yy As Long


    '''' Größe und Plazierung der Buttons und Checkboxes
    Private Sub Resize_urspruenglich(ByVal ct As Control, ByVal w As Long, ByVal h As Long)
        Dim ctrl As Control
        Dim iControls As Integer
        Dim iArr As Integer

        For Each ctrl In ct.Controls
            ' Each control is appended as a new column after the current highest one.
            iArr = ControlArray.GetUpperBound(1)
            ReDim Preserve ControlArray(6, iArr + 1)

            ControlArray(0, iArr + 1) = ctrl.Name
            ControlArray(1, iArr + 1) = ctrl.Left
            ControlArray(2, iArr + 1) = ctrl.Top
            ControlArray(3, iArr + 1) = ctrl.Width
            ControlArray(4, iArr + 1) = ctrl.Height
            ControlArray(5, iArr + 1) = ctrl.Font.Size
            ' The style is stored as its number. Regular 0, Bold 1 and Italic 2 are read back
            ' later; a combination such as Bold plus Italic (3) matches no case and ends up
            ' Regular.
            ControlArray(6, iArr + 1) = ctrl.Font.Style

            'falls Control ct Container für untergeordnete Controls ist, 
            'rekursiver Aufruf von Resize_urspruenglich
            iControls = ctrl.Controls.Count
            If iControls > 0 Then
                ' Child controls are recorded right after their container, in depth-first order,
                ' the same order Maximieren replays.
                Resize_urspruenglich(ctrl, ctrl.Width, ctrl.Height)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Searches cm's control tree depth-first for the control named s and applies column n scaled
    ''' by x and y. Exit Sub leaves only the current call, so the callers keep scanning their
    ''' remaining controls.
    ''' </summary>
    Private Sub Resize_Controls(ByVal cm As Control, _
        ByVal s As String, ByVal n As Integer, ByVal x As Double, ByVal y As Double)

        Dim ctrl As Control
        Dim sngFontSize As Single

        For Each ctrl In cm.Controls
            If ctrl.Name = s Then
                'ctrl gefunden
                ctrl.Left = ControlArray(1, n) * x
                ctrl.Top = ControlArray(2, n) * y
                ctrl.Width = ControlArray(3, n) * x
                ctrl.Height = ControlArray(4, n) * y
                ' The font follows the smaller factor so text fits both ways. Example: x 1.5, y
                ' 1.2 and size 10 give 12. A control named "ppgButton" is capped at 13.
                If x < y Then
                    sngFontSize = ControlArray(5, n) * x
                    If ctrl.Name = "ppgButton" Then
                        If sngFontSize > 13 Then
                            sngFontSize = 13
                        End If
                    End If
                    ctrl.Font = New Font(ctrl.Font.Name, sngFontSize)
                Else
                    sngFontSize = ControlArray(5, n) * y
                    If ctrl.Name = "ppgButton" Then
                        If sngFontSize > 13 Then
                            sngFontSize = 13
                        End If
                    End If
                    ctrl.Font = New Font(ctrl.Font.Name, sngFontSize)
                End If
                Select Case CInt(ControlArray(6, n))
                    Case 0 'Normal
                        ctrl.Font = New Font(ctrl.Font, FontStyle.Regular)
                    Case 1 'Fett
                        ctrl.Font = New Font(ctrl.Font, FontStyle.Bold)
                    Case 2 'Kursiv
                        ctrl.Font = New Font(ctrl.Font, FontStyle.Italic)
                End Select

                Exit Sub
            End If
            Resize_Controls(ctrl, s, n, x, y)
        Next
    End Sub

    Private Sub Maximieren()
        Dim i As Integer
        Dim dX As Double
        Dim dY As Double

        dX = clsFaktor.FaktorX
        dY = clsFaktor.FaktorY

        ' The form is enlarged by the same factors before its controls are repositioned.
        Me.Width = Me.Width * dX
        Me.Height = Me.Height * dY
        ' Starts at 1 because column 0 of ControlArray holds no control.
        For i = 1 To ControlArray.GetUpperBound(1)
            Resize_Controls(Me, ControlArray(0, i), i, dX, dY)
        Next i

    End Sub

    Private Sub frmGastinfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class
