Imports System.Globalization         'Liefert: culture info
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Data.SQLite

Imports dorsario.Entities
Imports dorsario.Utility
Imports dorsario.clientservices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class BradalinMainForm
    Inherits System.Windows.Forms.Form
    Implements IMessageFilter           'Redirects Windows messages (z.B. LBUTTON UP/DOWN, DOUBLECLICK, KEY events ..)

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally guarantees the base form is disposed even when disposing the component
        ' container throws.
        Try
            ' Owned components are released only on an explicit Dispose call, because during
            ' finalization they may already be finalized themselves.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents menuItemProxySettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuItemFullUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbVehicleLicenceNumber As System.Windows.Forms.MaskedTextBox
    Friend WithEvents menuLocalHsnTsnSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainerTop As System.Windows.Forms.SplitContainer
    Friend WithEvents VehicleImagePanel As System.Windows.Forms.Panel
    Friend WithEvents menuItemScaleUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuItemScaleDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuItemApplicationLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuCbApplicationLanguage As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tableCellKbaVehicleIdentification As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlManualVehicleSelection As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tableCellRescueCardItems As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tableCellManufacturerInfoItems As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents labelApplicationFunctionEnd As System.Windows.Forms.Label
    Friend WithEvents UpdateProgressBarNeu As System.Windows.Forms.ProgressBar
    Friend WithEvents tableCellUpdateProgress As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents textDownloadStatus As System.Windows.Forms.Label
    Friend WithEvents tableStatusBar As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tableCellBtnDataUpdate As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tableCellUpdateProgressBar As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tableCellApplicationFunctionEnd As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tableCellUpdateProgressCounter As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tableCellVehicleImages As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnRescueCardOpen As System.Windows.Forms.Button
    Friend WithEvents cbRescuecardFileList As System.Windows.Forms.ComboBox
    Friend WithEvents gbVehicleSelection As System.Windows.Forms.GroupBox
    Friend WithEvents gbKbaVehicleIdentification As System.Windows.Forms.GroupBox
    Friend WithEvents imageFuelTypeWarning As System.Windows.Forms.PictureBox
    Friend WithEvents tlVehicleSelection As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cbLicenseNumberAutoFormat As System.Windows.Forms.CheckBox
    Friend WithEvents cellBtnKbaSearch As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnLicenseSearch As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cleanDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    'Window related constants
    Const WM_KEYDOWN As Integer = &H100
    ''' <summary>
    ''' These are Integer so they compare directly with Message.Msg in the message filter. They are
    ''' the Win32 left-button down, up and double-click messages, and the S suffix only widens from
    ''' Short.
    ''' </summary>
    Const LButtonDown As Integer = &H201S
    Const LButtonUp As Integer = &H202S
    Const LButtonDoubleClick As Integer = &H203S

    ''' <summary>
    ''' This flag makes CreateToolhelp32Snapshot include all processes. The process id argument is
    ''' ignored in that mode.
    ''' </summary>
    Private Const TH32CS_SNAPPROCESS As Long = &H2&
    ''' <summary>
    ''' MAX_PATH is the Windows path length limit of 260 characters and sizes the buffer handed to
    ''' GetModuleFileNameEx.
    ''' </summary>
    Private Const MAX_PATH As Long = 260&
    ''' <summary>
    ''' GetModuleFileNameEx needs a process handle opened with both PROCESS_QUERY_INFORMATION and
    ''' PROCESS_VM_READ, so dropping either right makes the name lookup fail.
    ''' </summary>
    Private Const PROCESS_QUERY_INFORMATION As Long = &H400&
    Private Const PROCESS_VM_READ As Long = &H10&


    ' Windows message to be sent
    Private Const WM_LBUTTONDOWN As Long = &H201S
    ''' <summary>
    ''' This has the same value as LButtonUp but is typed Long to match the Long parameters of the
    ''' Declare functions below, so it should not be swapped for the Integer constant.
    ''' </summary>
    Private Const WM_LBUTTONUP As Long = &H202S

    '================================================================
    'Windows message to set the dropped width of a comboBox's dropdown 
    Const CB_SETDROPPEDWIDTH As Integer = &H160
    Const CB_GETDROPPEDWIDTH As Integer = &H15FS
    ''' <summary>
    ''' With DT_CALCRECT, DrawText only measures the text extent and draws nothing.
    ''' </summary>
    Const DT_CALCRECT As Integer = &H400S

    Const DummyVarForCompileDiffs As String = "This is my var"

    '================================================================
    'globale Deklarationen / DB / CurrentVehicle Daten / 


    '================================================================
    'Static Form Object Variables

    Dim mCbHst As DataTable

    '================================================================
    'ClientService
    '
    'Form > BradalinClientServiceHost > ClientService


    '========================================================================================
    'mDorsarioMainForm

    Private Shared mDorsarioMainForm As BradalinMainForm


    '========================================================================================
    'Certificate
    Dim mCertificateHandler As SecurityHandler

    '========================================================================================
    'Filter OBJECT reference global
    'Ggf auch mehrere um auch Re-Filter zu ermöglichen
    ' -> Mehr erfordert: Constructor: FilterObject( Neben Daten auch refrerence der vorherigen Filter übergeben)

    ''' <summary>
    ''' As HashSets, these filter lists silently ignore duplicate ids.
    ''' </summary>
    Dim mHstFilterList As HashSet(Of Integer)
    Dim mHtFilterList As HtFilterList
    Dim mAvFilterList As AvFilterList

    Dim mUtFilterList As HashSet(Of Integer)

    '========================================================================================
    'Current Vehicle
    Private mHsnTsn As HsnTsn

    '========================================================================================
    'Invoked control elements
    '

    'Last focused control element
    Private _lastFocusedControl As Control

    'Control list
    Private _controlList As List(Of Control)


    '========================================================================================
    '
    '    'Create the ToolTip and associate with the Form container.
    '
    Private ttKbaFuelType, ttHersteller, ttHaupttyp, ttMotorAv, ttKarosserieAv, ttSonstigeAv1, ttSonstigeAv2 As ToolTip

    '========================================================================================
    '
    '    'FAHRZEUG DATEN
    '
    Dim fuelCategoryValue As Integer

    ' List of all vehicles found for this customer

    Dim rescueCardIdVal As String

    Dim licencePlateNumber As String

    ''' <summary>
    ''' StreamWriter buffers output, so log text may not reach the file until Flush or Dispose is
    ''' called.
    ''' </summary>
    Public mLogFile As System.IO.StreamWriter

    ' <----------------------------------------------------------------------------------------->
    ' <----------------------------------------------------------------------------------------->
    ' Liste der derzeitigen Programm-Parameter
    '
    ' dorsarioSettingsFilename -> Filename der Setting Datei
    '
    ' mDatabaseFilename -> Filename der Datenbank-Datei
    ' 
    ' mDataDirectory -> Data-Directory
    '                (Hier Datenbank + Rettungskarten... in Data)
    ' mUpdateDirectory -> Data Update Directory
    '
    ' vehiclePicturesFolder -> Fahrzeugbilder
    ' 
    ' mRescueCardFolder -> Rettungskarten
    '
    ' <----------------------------------------------------------------------------------------->

    ''Lock for the event chain in combobox selected index changed event

    '========================================================================================
    '
    Dim mVehicleBitmapDictionary As Dictionary(Of Bitmap, Rectangle)

    Dim mApplicationSettings As ApplicationSettings

    Dim mViewOrder As List(Of String)

    Public mDatabaseFilename As String

    Private vehiclePicture As Bitmap
    Dim vehiclePicturedSkalierung As Integer    ' Der Skalierung zugewiesene komplette Höhe = SpeicherVariable

    Dim programDirectory

    Public vehiclePicturesFolder As String
    Public mRescueCardFolder As String

    '========================================================================================
    '
    '    'Global selection box semaphore
    Private SuchbaumAuswahlSemaphor As Boolean      '-> Augelöst bei... Eingabe eines Suchbaum-Elements. Zum Befüllen der Folge-Suchbaumelemente

    '========================================================================================
    '
    '    'Global variables
    '
    '    'Für Versionsnummer usw.
    '    ' Mögliche Abfragen:
    '    ' My.Application.Info.Copyright

    '

    '========================================================================================
    '
    '    'Language lists
    '    'Languages related to "original" rescuecard PDF file
    '    'A single rescuecard can be available in several languages
    Private mPdfLanguageList As List(Of String)

    '    'Languages available in the data load
    Private mDataLanguageList As List(Of String)

    '    'This language-list defines the language order used for safety data
    '    'The user can change the list-order in his configuration settings
    Private mUserDataLanguageOrderList As List(Of String)


    '========================================================================================
    '
    '    ' Containing the DB-list of all folders/pdf-language versions of original
    '    ' rescue card files which are existing in DB for the current vehicle selection
    Private mDorsarioDataList As List(Of dorsarioData)

    '    'Containing the list of pdf-files according to the given mDorsarioDataList
    Private mRescueCardList As List(Of pdfFile)
    Private mRescueCard As pdfFile
    Private mLegalNoticeList As List(Of pdfFile)
    Private mLegalNotice As pdfFile


    Private mSettingsManager As SettingsManager

    ''' <summary>
    ''' This can return IntPtr.Zero while activation is moving between windows.
    ''' </summary>
    Public Declare Function GetForegroundWindow Lib "user32.dll" () As IntPtr

    ''' <summary>
    ''' The A alias binds the ANSI entry point. For CB_SETDROPPEDWIDTH the width in pixels goes in
    ''' wParam. SendMessage waits until the target window has handled the message.
    ''' </summary>
    Private Declare Function SendMessageLong Lib "user32" Alias "SendMessageA" _
        (ByVal hwnd As Long, ByVal wMsg As Long, _
        ByVal wParam As Long, ByVal lParam As Long) As Long

    Private Declare Function DrawText Lib "user32" Alias "DrawTextA" _
        (ByVal hdc As Long, ByVal lpStr As String, _
        ByVal nCount As Long, ByVal lpRect As RECT, _
        ByVal wFormat As Long) As Long

    Private Declare Function ShowWindow Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal nCmdShow As SHOW_WINDOW) As Boolean

    ''' <summary>
    ''' Unlike SendMessage, PostMessage queues the message and returns at once, so the effect
    ''' happens after the caller continues.
    ''' </summary>
    Private Declare Function PostMessage Lib "user32.dll" Alias "PostMessageA" _
        (ByVal hwnd As Long, ByVal wMsg As Long, _
        ByVal wParam As Long, ByVal lParam As Long) As Long

    Private Declare Function OpenProcess Lib "KERNEL32.dll" (ByVal dwDesiredAccess As Long, _
        ByVal bInheritHandle As Long, ByVal dwProcessId As Long) As Long

    Private Declare Function CloseHandle Lib "KERNEL32.dll" (ByVal hObject As Long) As Long

    ''' <summary>
    ''' Passing 0 as hModule returns the path of the process executable. nSize is the buffer length
    ''' in characters.
    ''' </summary>
    Private Declare Function GetModuleFileNameEx Lib "psapi.dll" Alias "GetModuleFileNameExA" _
        (ByVal hProcess As Long, _
        ByVal hModule As Long, ByVal lpFilename As String, _
        ByVal nSize As Long) As Long

    ''' <summary>
    ''' PROCESSENTRY32.dwSize must be set before this first call or it fails. Process32First must
    ''' run before Process32Next, which returns 0 once no more processes are left.
    ''' </summary>
    Private Declare Function Process32First Lib "KERNEL32.dll" (ByVal hSnapshot As Long, _
        ByRef lppe As PROCESSENTRY32) As Long

    Private Declare Function Process32Next Lib "KERNEL32.dll" (ByVal hSnapshot As Long, _
        ByRef lppe As PROCESSENTRY32) As Long

    ''' <summary>
    ''' The snapshot handle has to be released with CloseHandle, just like handles from OpenProcess,
    ''' or it leaks for the life of the process.
    ''' </summary>
    Private Declare Function CreateToolhelp32Snapshot Lib "KERNEL32.dll" (ByVal dwFlags As Long, _
        ByVal th32ProcessID As Long) As Long

    ''' <summary>
    ''' This returns True while the window is minimized.
    ''' </summary>
    Private Declare Function IsIconic Lib "user32.dll" (ByVal hwnd As IntPtr) As Boolean

    ''' <summary>
    ''' A Nothing argument matches any class or title. The result is IntPtr.Zero when no window
    ''' matches, and SetLastError lets Marshal.GetLastWin32Error read the cause. CharSet.Auto
    ''' resolves to the Unicode entry point on Windows NT based systems.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("USER32.DLL", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> Public Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr

    End Function

    ''' <summary>
    ''' Windows may refuse the request and return False when the calling process is not the
    ''' foreground process.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("USER32.DLL", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> Public Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean

    End Function

    <System.Runtime.InteropServices.DllImport("USER32.DLL", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> Public Shared Function SetCapture(ByVal hWnd As IntPtr) As Boolean

    End Function
End Class
