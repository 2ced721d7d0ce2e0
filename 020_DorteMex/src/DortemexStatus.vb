' Holds the designer-side part of a Windows Forms window: the controls it declares, the per-window
' working state, the configuration kept in Shared fields, and the native entry points the rest of
' the class calls. The controls are declared WithEvents, so handler methods in other parts of the
' partial class can attach to them with Handles clauses. Instance fields live and die with each
' window, while the Shared fields carry values across every instance in the process. Native calls
' go to one exported function in a DLL located by relative path and to the kernel32 INI-file read
' and write functions.
Imports Ionic.Zip
Imports ObroLin
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Description
Imports System.ComponentModel
Imports System.Runtime.InteropServices
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class DortemexStatus
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Collects non-visual components the designer creates, such as the ToolTip, so they can be
    ''' disposed together with the form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new control to one of them moves any
    ''' Handles-based event handlers to the new instance.
    ''' </summary>
    Friend WithEvents RemoveJobCNTXT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ADDMBTN As System.Windows.Forms.Button
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents VideoBTN As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents OrgLiteRDO As System.Windows.Forms.RadioButton
    Friend WithEvents OrgRDO As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents PopulateRDO As System.Windows.Forms.RadioButton
    Friend WithEvents HeldHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents PurchaseLink As System.Windows.Forms.LinkLabel
    Friend WithEvents BalanceGROUP As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents BalanceLBL As System.Windows.Forms.Label
    Friend WithEvents BalanceGROUP2 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents BalanceLBL2 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents BalanceLink As System.Windows.Forms.LinkLabel
    Friend WithEvents BalanceLINK2 As System.Windows.Forms.LinkLabel
    Friend WithEvents BalanceLBL3 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents BalanceLBL4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel3 As System.Windows.Forms.LinkLabel
    Friend WithEvents CSV As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PricingLink As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents NotReorderCHK As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label

    ''' <summary>
    ''' Public Const values are copied into any assembly that references them at compile time, so
    ''' changing this value also requires recompiling those callers.
    ''' </summary>
    Public Const TAXYEAR = "2019"
    ''' <summary>
    ''' Stays Nothing until code in this class allocates it, so readers must check for Nothing
    ''' before indexing.
    ''' </summary>
    Private gwJobs() As String
    Dim login As String
    Dim pw As String
    Dim gwLite As Boolean
    Dim iAmSaving As Boolean
    Dim cLine() As String
    ''' <summary>
    ''' Nothing until a list is created, so adding to it before that throws.
    ''' </summary>
    Dim namesList As List(Of ReadNameNDX)
    ''' <summary>
    ''' These three flags default to False for each new window.
    ''' </summary>
    Private _handleChange As Boolean
    Private _edited As Boolean
    Private _saveNow As Boolean
    ''' <summary>
    ''' These Shared fields belong to the type, not to one window. Values set while one
    ''' DortemexStatus is open stay in place for any later instance until the process ends.
    ''' </summary>
    Public Shared oTaxSetup As TaxSetup
    Private Shared pdataPath As String
    Private Shared pdbfPath As String
    Private Shared pPreparerName As String
    Public Shared exeDir As String
    Private Shared pExtPath As String
    Private Shared pExtDataPath As String
    ''' <summary>
    ''' Defaults to False until set, and that value then applies to every instance.
    ''' </summary>
    Private Shared pIntOrExt As Boolean
    Private Shared pacctNum As String
    Private Shared pBBSPass As String

    ''' <summary>
    ''' The DLL loads on the first call rather than when the form loads. Both arguments are ANSI
    ''' BSTRs passed ByRef, so the native side can replace them and the caller sees the new strings.
    ''' </summary>
    <DllImport("..\FT\NETTOPB.DLL", EntryPoint:="GetDMPath")>
    Public Shared Function GetDMPath(<MarshalAs(UnmanagedType.AnsiBStr)> ByRef idNum As String, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef sPassStringToDLL As String) As Integer
    End Function
    ''' <summary>
    ''' Plain Declare marshals strings as ANSI, matching the explicit "A" alias; per Win32, passing
    ''' Nothing as KeyName deletes the whole section.
    ''' </summary>
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal AppName As String, ByVal KeyName As String, ByVal keydefault As String, ByVal FileName As String) As Integer
    ''' <summary>
    ''' Auto binds to the Unicode export on current Windows; lpReturnedString must have capacity of
    ''' at least nSize, and the return value is the number of characters copied.
    ''' </summary>
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
End Class
