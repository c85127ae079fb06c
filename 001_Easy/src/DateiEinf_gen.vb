' Designer-side part of a Windows Forms form: it disposes the designer component container,
' declares two WithEvents controls, and holds the form's shared state. That state includes menu
' captions carrying their keyboard shortcuts, help texts for drive, folder and file views, and
' flags the form's other code reads and writes. It also declares Win32 imports for free disk
' space, drive type and the shell's format-drive dialog, with a managed wrapper that converts Long
' arguments into the native integer types.
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class DateiEinfügen
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        ' Try/Finally guarantees the base form is disposed even if disposing the container throws.
        Try
            ' The container is released only on an explicit Dispose, not from a finalizer, and
            ' only if the designer ever created it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try

    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers elsewhere in the class bind to this dialog's events through Handles
    ''' clauses.
    ''' </summary>
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label1 As Windows.Forms.Label

    ''' <summary>
    ''' Values the wrapper passes as the native format-ID argument. A value of zero requests the
    ''' default capacity for the drive.
    ''' </summary>
    Private Const SHFD_CAPACITY_DEFAULT As Integer = &H0
    Private Const SHFD_CAPACITY_360 As Integer = &H3
    Private Const SHFD_CAPACITY_720 As Integer = &H5
    ''' <summary>
    ''' Values passed as the native options argument. A quick format is zero, so it is the result
    ''' when no option bit is set.
    ''' </summary>
    Private Const SHFD_FORMAT_QUICK As Integer = &H0
    Private Const SHFD_FORMAT_FULL As Integer = &H1
    Private Const SHFD_FORMAT_SYSONLY As Integer = &H2

    Private Drive As Long
    Private blSuccess As Boolean
    Private result As Boolean

    Private Const AudioWiedergabeC As String = "Audiowiedergabe / Hörbuchfunktion"
    Private Const ÄDatei As String = "Älteste Datei   Strg+Pfeillinks"
    Private Const ÄOrdnerC As String = "Ältester Ordner   Strg+Pfeillinks"
    Private BmpNachPdfAktiv As Boolean
    Private Const Brennen As String = "1 Inhalt des Brennerordners auf CD/DVD/Blu-ray brennen"
    Private Const Chronrück As String = "- Chronologisch rückwärts   F9"
    Private Const ChronVor As String = "+ Chronologisch vorwärts   F10"
    Private Const DateiAsc2Win As String = "Datei von Ascii nach Windows/Ansi konvertieren"
    Private Const DateiGruppenC As String = "Dateigruppen filtern      Strg+D"
    Private Const DateiListeSpeichernC As String = "Dateiliste als Text speichern   Strg+S"
    ''' <summary>
    ''' Lines here are separated by vbLf alone, whereas the navigation help texts below use vbCrLf.
    ''' </summary>
    Private Const DbNeueDBInfo As String = "Lösche bitte hier den Text und schreibe pro Zeile" & vbLf & "einen Feldnamen. Diese stehen später in der DB." & vbLf & "Du kannst so viele Feldnamen vergeben, wie Du möchtest." & vbLf & "Speichern mit Strg+s oder Abbruch mit Escape!"
    Private Const DiaSchauC As String = "Diaschau"
    Private Const EasysTmpDir As String = "estmp0778.tmp"
    Private Const GehZuElement As String = "Elementnummer eingeben F6"
    Private Const HpUpload As String = "Hochladen auf Homepage (FTP)"
    Private Const HardwareSicherEntf As String = "Hardware sicher entfernen"
    ''' <summary>
    ''' Each help text ends with the same two lines about the context key and Ctrl+Space, so keep
    ''' them in step when editing.
    ''' </summary>
    Private Const hTextDateien As String = "Drücke die Rückschritt-Taste für die Ordneransicht," & vbCrLf & "Drücke Enter zum öffnen der Datei!" & vbCrLf & "Kontext-Taste = weitere Funktionen!" & vbCrLf & "Strg+Leerschritt = Kontextsensitive Hilfe"
    Private Const hTextLaufwerk As String = "Navigiere mit den 4 Pfeiltasten durch Laufwerke und Ordner!" & vbCrLf & "Enter zeigt die Dateiliste!" & vbCrLf & "Kontext-Taste = weitere Funktionen!" & vbCrLf & "Strg+Leerschritt = Kontextsensitive Hilfe"
    Private Const hTextOrdner As String = "Pfeilrechts für weitere Unterordner!" & vbCrLf & "Drücke Enter, um die Dateiliste anzusehen!" & vbCrLf & "Kontext-Taste = weitere Funktionen!" & vbCrLf & "Strg+Leerschritt = Kontextsensitive Hilfe"
    Private Const jDatei As String = "Jüngste Datei   Strg+Pfeilrechts"
    Private Const jOrdnerC As String = "Jüngster Ordner   Strg+Pfeilrechts"
    Private Const CopieAnfertigenC As String = "Kopie im aktuellen Ordner erstellen   Strg+K"
    Private Const KonvMarkEleC As String = "Konvertierung markierter Elemente   Alt+K"
    ''' <summary>
    ''' Friend rather than Private, so other code in the assembly can build the same copy-name
    ''' prefix.
    ''' </summary>
    Friend Const KopieVon As String = "Kopie von "
    Private Const LFormatC As String = "Datenträger formatieren"
    Private Const MarkAnfangC As String = " Markierungsanfang festlegen   Strg+F1"
    Private Const MarkEndeC As String = " Markierungsende festlegen   Strg+F2"
    Private Const MarkierungAufheben As String = " Markierungen aufheben   Strg+Umschalt+A"
    ''' <summary>
    ''' Three HTML line breaks followed by CRLF, so text appended after it starts on a new source
    ''' line.
    ''' </summary>
    Private Const McDreiLz As String = "<br><br><br>" & vbCrLf
    Private Const McHerunterladenC As String = "Herunterladen aus Deiner Cloud   Strg+H"
    Private Const McLink As String = "Erstelle Downloadlink in der Zwischenablage   Strg+E"
    Private Const McLöschenC As String = "Lösche Dateien in Deiner Cloud   Entf."
    Private Const MDIDC As String = "Meine Dateien in der Cloud"
    Private Const MP3VerbindenC As String = "MP3-Dateien verbinden"
    Private Const NeueDatei As String = "Neue Datei anlegen   Strg+N"
    Private Const NeueDBAnlegen As String = "Neue Datenbank anlegen   Strg+N"
    Private Const NeueDMAnlegen As String = "Neue Dokumentmappe anlegen   Strg+N"
    Private Const NeuesMakroAnlegenC As String = "Neues Makro erstellen   Strg+N"
    Private Const NWOAnlegenC As String = "0 Netzwerkordner zufügen"
    Private Const NWOC As String = "NetzwerkOrdner"
    Private Const OCRC As String = "OCR Texterkennung starten"
    Private Const OrdnerEinfügen As String = "Einfügen des Ordners   Strg+V"
    Private Const QuellcodeC As String = "Bearbeite HTM-, HTML- und PHP-Datei"
    Private Const Umbenennen As String = " Umbenennen   F2"
    Private Const ZippenC As String = "Zip die markierten Elemente   Strg+Z"

    Private AlleLöschen As Boolean
    Private BrennerIstDa As Boolean
    Private CdLaufwerkIstBereit As Boolean
    Private CdLaufwerkIstDa As Boolean
    Private Dateiensammeln As Boolean
    Private DateiOhnePfad As String
    Private DbUndDmAktiv As Boolean
    Private LstElement As String
    ''' <summary>
    ''' Declared as the untyped Array base class, so element access is late-bound and unchecked at
    ''' compile time.
    ''' </summary>
    Private McArray As Array
    Private McLöschenNichtMöglich As Boolean
    Private OEZ As Boolean
    Private MyImage As Bitmap

    ''' <summary>
    ''' SetLastError makes the Win32 error code readable through Marshal.GetLastWin32Error after a
    ''' False return. CharSet.Auto picks the Unicode entry point on current Windows.
    ''' </summary>
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Shared Function GetDiskFreeSpaceEx(ByVal lpDirectory As String, ByRef lpFreeBytesAvailable As _ULARGE_INTEGER, ByRef lpTotalNumberOfBytes As _ULARGE_INTEGER, ByRef lpTotalNumberOfFreeBytes As _ULARGE_INTEGER) As Boolean

    End Function

    ''' <summary>
    ''' ExactSpelling stops the marshaller from searching for A or W suffixed names, so the export
    ''' must be named exactly SHFormatDrive.
    ''' </summary>
    <DllImport("shell32", EntryPoint:="SHFormatDrive", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Private Shared Function SHFormatDriveNative(ByVal hwndOwner As IntPtr, ByVal drive As UInteger, ByVal fmtID As UInteger, ByVal options As UInteger) As UInteger

    End Function

    ''' <summary>
    ''' CUInt throws an OverflowException for negative values or values above UInteger.MaxValue, so
    ''' callers must pass a drive index and flags within 0 to 4294967295. The native UInteger result
    ''' widens into Long and therefore stays non-negative.
    ''' </summary>
    Public Shared Function SHFormatDrive(ByVal hwndOwner As Long, ByVal lngDrive As Long, ByVal lngCapacity As Long, ByVal lngFormatType As Long) As Long
        ' New IntPtr(Long) throws OverflowException on a 32-bit process if the handle value
        ' exceeds the Int32 range.
        Return SHFormatDriveNative(New IntPtr(hwndOwner), CUInt(lngDrive), CUInt(lngCapacity), CUInt(lngFormatType))
    End Function

    ''' <summary>
    ''' The ANSI entry point is named explicitly. VBByRefStr marshals the VB string as a modifiable
    ''' ANSI buffer and copies it back, so RootDir must be a variable, for example "C:\", not a
    ''' literal.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="GetDriveTypeA", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Private Shared Function GetDriveType(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef RootDir As String) As Integer

    End Function

End Class
