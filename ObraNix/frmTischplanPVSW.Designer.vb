Imports System.Drawing.Printing
Imports BtrvAccessIxvaza

Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnTE7 As System.Windows.Forms.Button
    Friend WithEvents btnTEok As System.Windows.Forms.Button
    Friend WithEvents lstbPseudotische As System.Windows.Forms.ListBox
    Friend WithEvents pnlNummernblock As System.Windows.Forms.Panel
    Friend WithEvents btnHauptraum As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoRaumeinstellung As System.Windows.Forms.RadioButton
    Friend WithEvents rdoBitmapeinstellung As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnZizuaufheben As System.Windows.Forms.Button
    Friend WithEvents btnZizu As System.Windows.Forms.Button
    Friend WithEvents lstbZimmerzuordnung As System.Windows.Forms.ListBox
    Friend WithEvents btnSgzu As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents btnbelTischezurueck As System.Windows.Forms.Button
    Friend WithEvents btnbelTischevor As System.Windows.Forms.Button
    Friend WithEvents printScreen As Printing.PrintDocument
    Friend WithEvents btnScreenshot As System.Windows.Forms.Button
    Friend WithEvents btnF As System.Windows.Forms.Button
    Friend WithEvents btnZ As System.Windows.Forms.Button
    Friend WithEvents btnK As System.Windows.Forms.Button
    Friend WithEvents btnC As System.Windows.Forms.Button
    Friend WithEvents btnS As System.Windows.Forms.Button
    Friend WithEvents lblBedienerbel As System.Windows.Forms.Label
    Friend WithEvents btnTENC As System.Windows.Forms.Button
    Friend WithEvents btnTEN9 As System.Windows.Forms.Button
    Friend WithEvents btnTEN8 As System.Windows.Forms.Button
    Friend WithEvents btnTEN6 As System.Windows.Forms.Button
    Friend WithEvents btnTEN5 As System.Windows.Forms.Button
    Friend WithEvents btnTEN4 As System.Windows.Forms.Button
    Friend WithEvents btnTEN3 As System.Windows.Forms.Button
    Friend WithEvents btnTEN2 As System.Windows.Forms.Button
    Friend WithEvents btnTEN1 As System.Windows.Forms.Button
    Friend WithEvents btnTENK As System.Windows.Forms.Button
    Friend WithEvents btnTEN0 As System.Windows.Forms.Button
    Friend WithEvents btnTEN7 As System.Windows.Forms.Button
    Friend WithEvents btnTENOK As System.Windows.Forms.Button
    Friend WithEvents txtTischeingabealt As System.Windows.Forms.TextBox
    Friend WithEvents txtTischeingabe As System.Windows.Forms.TextBox
    Friend WithEvents pnlTEeingabe As System.Windows.Forms.Panel
    Friend WithEvents btnZiffernblock As System.Windows.Forms.Button
    Friend WithEvents btnbelTischev As System.Windows.Forms.Button
    Friend WithEvents btnbelTischez As System.Windows.Forms.Button
    Friend WithEvents txtbAusgabe As System.Windows.Forms.TextBox
    Public WithEvents timerBelegteTische As System.Windows.Forms.Timer
    Friend WithEvents btnBonst As System.Windows.Forms.Button
    Friend WithEvents lblBonst As System.Windows.Forms.Label
    Friend WithEvents btnName As System.Windows.Forms.Button
    Friend WithEvents chkTiBedG As System.Windows.Forms.CheckBox
    Public WithEvents tmTw As System.Windows.Forms.Timer
End Class
