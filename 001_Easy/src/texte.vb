' A maximized, fixed-border Windows Forms window built around a rich text box, with several list
' boxes, a list view, two buttons, three context menus, two timers and file and font dialogs; most
' sizes, positions and texts come from the form's resource file through ApplyResources. The second
' half declares German caption and message constants and the private state fields of the form,
' including two parallel undo arrays sized by UndoMax. InitializeComponent must run before any
' control field is used, because until then every WithEvents field is Nothing.
Option Strict On
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class texte
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The constructor only builds the controls, so every control field is set once it returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form release its window handle and child controls even
        ' if disposing the component container throws.
        Try
            ' Only an explicit Dispose (disposing True) releases the container, which owns the
            ' three context menus and both timers because they were created with Me.components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(texte))
        Me.rtf = New System.Windows.Forms.RichTextBox()
        Me.cm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.TimerStatus = New System.Windows.Forms.Timer(Me.components)
        Me.LblMoment = New System.Windows.Forms.Label()
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.LstDSB = New System.Windows.Forms.ListBox()
        Me.Lsv = New System.Windows.Forms.ListView()
        Me.CmB = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LstWorte = New System.Windows.Forms.ListBox()
        Me.LstSpalteNr = New System.Windows.Forms.ListBox()
        Me.CmdOKAY = New System.Windows.Forms.Button()
        Me.CmdAbbruch = New System.Windows.Forms.Button()
        Me.TimerWarten = New System.Windows.Forms.Timer(Me.components)
        Me.CmBlock = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LblStatus = New System.Windows.Forms.Label()
        Me.LstÖffnenMit = New System.Windows.Forms.ListBox()
        Me.TxtStatus = New System.Windows.Forms.TextBox()
        Me.TxtAnsicht = New System.Windows.Forms.TextBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'rtf
        '
        Me.rtf.BackColor = System.Drawing.SystemColors.Window
        Me.rtf.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.rtf, "rtf")
        Me.rtf.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rtf.Name = "rtf"
        '
        'cm
        '
        Me.cm.Name = "cm"
        resources.ApplyResources(Me.cm, "cm")
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.CheckFileExists = False
        '
        'TimerStatus
        '
        Me.TimerStatus.Interval = 500
        '
        'LblMoment
        '
        resources.ApplyResources(Me.LblMoment, "LblMoment")
        Me.LblMoment.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LblMoment.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblMoment.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblMoment.Name = "LblMoment"
        Me.LblMoment.UseCompatibleTextRendering = True
        Me.LblMoment.UseMnemonic = False
        '
        'LstDSB
        '
        Me.LstDSB.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstDSB.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstDSB.FormattingEnabled = True
        resources.ApplyResources(Me.LstDSB, "LstDSB")
        Me.LstDSB.Name = "LstDSB"
        '
        'Lsv
        '
        Me.Lsv.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.Lsv.AutoArrange = False
        Me.Lsv.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Lsv.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.Lsv.HideSelection = False
        resources.ApplyResources(Me.Lsv, "Lsv")
        Me.Lsv.MultiSelect = False
        Me.Lsv.Name = "Lsv"
        Me.Lsv.UseCompatibleStateImageBehavior = False
        Me.Lsv.View = System.Windows.Forms.View.List
        '
        'CmB
        '
        Me.CmB.Name = "CmB"
        resources.ApplyResources(Me.CmB, "CmB")
        '
        'LstWorte
        '
        Me.LstWorte.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstWorte.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstWorte.FormattingEnabled = True
        resources.ApplyResources(Me.LstWorte, "LstWorte")
        Me.LstWorte.Name = "LstWorte"
        '
        'LstSpalteNr
        '
        Me.LstSpalteNr.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstSpalteNr.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstSpalteNr.FormattingEnabled = True
        resources.ApplyResources(Me.LstSpalteNr, "LstSpalteNr")
        Me.LstSpalteNr.Name = "LstSpalteNr"
        '
        'CmdOKAY
        '
        resources.ApplyResources(Me.CmdOKAY, "CmdOKAY")
        Me.CmdOKAY.Name = "CmdOKAY"
        Me.CmdOKAY.UseCompatibleTextRendering = True
        Me.CmdOKAY.UseMnemonic = False
        Me.CmdOKAY.UseVisualStyleBackColor = True
        '
        'CmdAbbruch
        '
        resources.ApplyResources(Me.CmdAbbruch, "CmdAbbruch")
        Me.CmdAbbruch.Name = "CmdAbbruch"
        Me.CmdAbbruch.UseCompatibleTextRendering = True
        Me.CmdAbbruch.UseMnemonic = False
        Me.CmdAbbruch.UseVisualStyleBackColor = True
        '
        'TimerWarten
        '
        Me.TimerWarten.Interval = 250
        '
        'CmBlock
        '
        Me.CmBlock.Name = "CmBlock"
        resources.ApplyResources(Me.CmBlock, "CmBlock")
        '
        'LblStatus
        '
        resources.ApplyResources(Me.LblStatus, "LblStatus")
        Me.LblStatus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblStatus.Name = "LblStatus"
        Me.LblStatus.UseCompatibleTextRendering = True
        Me.LblStatus.UseMnemonic = False
        '
        'LstÖffnenMit
        '
        Me.LstÖffnenMit.FormattingEnabled = True
        resources.ApplyResources(Me.LstÖffnenMit, "LstÖffnenMit")
        Me.LstÖffnenMit.Name = "LstÖffnenMit"
        '
        'TxtStatus
        '
        Me.TxtStatus.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtStatus.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.TxtStatus, "TxtStatus")
        Me.TxtStatus.Name = "TxtStatus"
        Me.TxtStatus.ShortcutsEnabled = False
        Me.TxtStatus.TabStop = False
        '
        'TxtAnsicht
        '
        Me.TxtAnsicht.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtAnsicht.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.TxtAnsicht, "TxtAnsicht")
        Me.TxtAnsicht.Name = "TxtAnsicht"
        Me.TxtAnsicht.ReadOnly = True
        Me.TxtAnsicht.ShortcutsEnabled = False
        Me.TxtAnsicht.TabStop = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'texte
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TxtAnsicht)
        Me.Controls.Add(Me.TxtStatus)
        Me.Controls.Add(Me.LstÖffnenMit)
        Me.Controls.Add(Me.LblStatus)
        Me.Controls.Add(Me.CmdAbbruch)
        Me.Controls.Add(Me.CmdOKAY)
        Me.Controls.Add(Me.LstSpalteNr)
        Me.Controls.Add(Me.LstWorte)
        Me.Controls.Add(Me.Lsv)
        Me.Controls.Add(Me.LstDSB)
        Me.Controls.Add(Me.LblMoment)
        Me.Controls.Add(Me.rtf)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "texte"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these controls; reassigning a field moves those
    ''' handlers to the new object.
    ''' </summary>
    Friend WithEvents rtf As RichTextBox
    Friend WithEvents cm As ContextMenuStrip
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    ''' <summary>
    ''' Assigned an Interval of 500 milliseconds in InitializeComponent and not enabled there.
    ''' </summary>
    Friend WithEvents TimerStatus As System.Windows.Forms.Timer
    Friend WithEvents LblMoment As Label
    Friend WithEvents FontDialog1 As FontDialog
    Friend WithEvents LstDSB As ListBox
    Friend WithEvents Lsv As ListView
    Friend WithEvents CmB As ContextMenuStrip
    Friend WithEvents LstWorte As ListBox
    Friend WithEvents LstSpalteNr As ListBox
    Friend WithEvents CmdOKAY As Button
    Friend WithEvents CmdAbbruch As Button
    ''' <summary>
    ''' Assigned an Interval of 250 milliseconds in InitializeComponent, twice as fast as
    ''' TimerStatus, and likewise not enabled there.
    ''' </summary>
    Friend WithEvents TimerWarten As System.Windows.Forms.Timer
    Friend WithEvents CmBlock As ContextMenuStrip
    Friend WithEvents LblStatus As Label
    Friend WithEvents LstÖffnenMit As ListBox
    Friend WithEvents TxtStatus As TextBox
    Friend WithEvents TxtAnsicht As TextBox
    Friend WithEvents OpenFileDialog1 As OpenFileDialog

#Region "Public und Private..."
    ''' <summary>
    ''' Caption and message texts; several begin with a digit or "#", some show a shortcut such as
    ''' "Strg+S", and "&amp;" marks a mnemonic letter where menus display it.
    ''' </summary>
    Private Const AbbruchC As String = " Textbearbeitung abbrechen   ESCAPE"
    Private Const AsciiNachAnsiC As String = "Konvertiere Text von Ascii nach Ansi"
    Private Const DeutschUmlautC As String = "Deutsche Umlaute wieder herstellen"
    Private Const DeutschUmlautäöüC As String = "Deutsche Umlaute herstellen ""ae zu ä"" usw.   Strg+Alt+U"

    Private Const bTextC As String = "Brailletext"
    Private Const chronSortC As String = "Chronologisch sortieren"
    Private Const Dateizufügen As String = "Datei einfügen"
    Private Const DoppelZeilenWeg As String = "0 Doppelte Zeilen entfernen"
    Private Const DoppelLeerzeilenWeg As String = "2 Doppelte Leerzeilen entfernen"
    Private Const FokusZeileZentrierenC As String = "Fokuszeile zentrieren"
    Private Const g As String = "gewählt "
    Private Const GehInSpalte As String = "Gehe in Spalte 1-80"
    ''' <summary>
    ''' Three lines joined with vbNewLine; each doubled quote inside a literal becomes one quote
    ''' character in the text.
    ''' </summary>
    Private Const GrafikVorhandenC As String = "Dieses Dokument enthält eine eingebettete Grafik!" & vbNewLine &
                                                       "Wechsle bitte mit ""Ktx H"" in den Browser und wiederhole den Ausdruck!" & vbNewLine &
                                                       "Mit ""Escape"" kommst Du nach dem Druck wieder hier in den Text zurück!"

    Private Const GroßSchriftc As String = "7 Text in Großbuchstaben konvertieren"
    Private Const KleinSchriftc As String = "6 Text in Kleinbuchstaben konvertieren"
    Private Const LeseModusC As String = "Lesemodus für Tabellen   Strg+L"
    Private Const LöscheZeilenMitC As String = "Lösche alle Zeilen mit dem Wort"
    Private Const LöscheZeilenMitZahlenC As String = "Lösche alle Zeilen, die Ziffern enthalten"
    Private Const LöscheZeilenOhneC As String = "Lösche alle Zeilen ohne das Wort"

    Private Const LöscheZeichenAmZeilenanfangC As String = "Lösche am Zeilenanfang das Zeichen"
    Private Const LängsteZeileC As String = "&Längste Zeile anspringen"
    Private Const lzlzRaus As String = ("1 Doppelte Leerräume entfernen")
    Private Const MBZ As String = " Makrobefehle anzeigen und auswählen  F1"
    Private Const NachExcelC As String = "8 Export nach MS Excel"
    Private Const nG As String = "Nicht gewählt "
    Private Const Nummeriere As String = "Nummeriere alle Zeilen"
    Private Const OrdneText As String = "Ordne den Text"
    Private Const SendLPT1 As String = " Sende Text an LPT1:"
    Private Const SendLPT2 As String = " Sende Text an LPT2:"
    Private Const SendLPT3 As String = " Sende Text an LPT3:"
    Private Const SpalteLöschen As String = "Spalte löschen..."
    Private Const Speichern As String = "&Speichern   Strg+S"
    Private Const SpeichernFürWord As String = " Speichere Text in Absätzen z.B. für MS Word"
    Private Const SpeicherAbsätzeInDateienC As String = " Speichere jeden Absatz in einer eigenen Datei"
    Private Const StandardexportC As String = "9 Standardexport einer Tabelle ins CSV-Format"
    Private Const TabelleBlockweiseC As String = "Tabelle in einzelnen Blöcken darstellen"
    Private Const TabellenBlockMitFeldnameC As String = " Tabelle in Blöcken mit Feldnamen darstellen"
    Private Const TextAnalyseC As String = "# Textanalyse starten"
    Private Const TextLinksbündig As String = "4 Text linksbündig ausrichten"
    Private Const VonBisLöschen As String = "Von bis Spalte löschen..."
    Private Const TIEDZ As String = " Text intelligent zerlegen"
    ''' <summary>
    ''' Visual Basic array bounds are upper bounds, so Undo(UndoMax) and UndoOffset(UndoMax) each
    ''' have 51 slots, indexes 0 through 50.
    ''' </summary>
    Private Const UndoMax As Integer = 50
    Private Const WahlDerSchrift As String = " Schriftwahl bei RTF-Dateien"
    Private Const WorteEinerSpalteLöschen As String = "Worte vertikal löschen..."
    Private Const ZähleZeichenkette As String = " Zähle Zeichenkette"
    Private Const ZählWortwiederholung As String = " Zähle Wortwiederholungen"

    ''' <summary>
    ''' Several fields share one Dim line; DateienOhneRsk starts as a bare file name with a leading
    ''' backslash rather than a full path.
    ''' </summary>
    Private AktZ As Integer = 0, BitteNachExcel As Boolean, BlockEnde As Integer = 0, BlockString As String = "", DateienOhneRsk As String = "\quickstartdatei.txt"
    Private AlterName As String = ""
    Private FalschesDateiFormat As Boolean
    Private FormFeedKonvertNötig As Boolean
    Private Geändert As Boolean
    Private GeändertSoLassen As Boolean
    Private GeändertAufTruSetzen As Boolean
    Private GeheNichtÜberRtfGotfokus As Boolean
    Private GehInSpalteI As Integer = 1
    Private GeladeneDatei As String = ""
    Private hGedrück As Boolean
    Private IiL As Integer = 0
    ''' <summary>
    ''' Declared as the untyped System.Array and Nothing until assigned; under Option Strict each
    ''' element read comes back as Object and needs an explicit conversion.
    ''' </summary>
    Private jZ As Array
    Private KeineRsk As Boolean
    Private KommeVonF3 As Boolean
    Private LGedrück As Boolean
    Private LöschMitZahlenAktiv As Boolean
    Private LsvAdrIndex As Integer = 0
    Private MdAktiv As Boolean
    Private NaviMdAktiv As Boolean
    Private NaviSW As String = ""
    Private NurFürStrgPlusU As Boolean
    Private PassenNoch As Integer = 0
    Private RtfGeladen As Boolean
    Private RtfOffset As Integer = 0
    Private RtfWegenRtf As String = ""
    Private RückwärtsAktiv As Boolean
    Private Schrift As String = ""
    Private TimerSeite As Integer = 0
    Private TimerSeite0 As Integer = 0
    Private TmpSftr As String = ""
    Private tZ As Array
    Private UndoCount As Integer = 0
    ''' <summary>
    ''' Both arrays share the bound UndoMax, so a change to it resizes them together and keeps their
    ''' lengths equal.
    ''' </summary>
    Private Undo(UndoMax) As String
    Private UndoOffset(UndoMax) As Integer
    Private WordFormat As Boolean
    Private WortNummer As Integer = 0
    Private x As Integer = 0
    Private ZielOffset As Integer = 0
    Private zZMitRand As Double = 0

#End Region
End Class
