' Declares the designer-managed half of a Windows Forms dialog: it disposes of the component
' container, holds control, date, recurrence and group fields, and imports native functions from
' one DLL. The imports bind lazily, and these members only take effect through the other partial
' file.
Imports System.IO
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports ObroLin

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class ApptDetail
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes base disposal run even if disposing the container throws.
        Try
            ' The container is released only on an explicit Dispose call, not from the finalizer,
            ' and only if it was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cboColor As System.Windows.Forms.ImagedCombo
    Friend WithEvents Label4 As Label
    Friend WithEvents btnEditStatus As Button
    Friend WithEvents ImageList1 As ImageList

    Dim mainWindow As Form1
    Dim bOnLoad As Boolean
    Dim bOnSave As Boolean
    Private NewStartDate As Date
    Private NewEnddate As Date
    Public oSaveAppointment As SaveAppointment
    Public RecurChangeNotification As Boolean
    Private _priorRecurrenceEnd As Date
    Private _priorRecurrenceType As String
    Private _priorRecurrenceGUID As String
    Private _priorWeekDays As Integer
    Private _priorWeekOfMonth As Integer
    Private _groupFlag As Boolean
    Private _groupGUID As String
    Private _duration As Long
    Public SettingsFile As FileInfo
    Const NumberOfColors As Integer = 26

    ''' <summary>
    ''' String arguments are marshalled as ANSI, and the relative library path is resolved on first
    ''' call, so a missing DLL fails only when it is invoked.
    ''' </summary>
    Private Declare Ansi Function READDEMO Lib "..\ft\NETTOPB.dll" (ByVal passedString As String, ByVal len As Integer) As Integer
    Private Declare Ansi Function ZIPSEARCH Lib "..\FT\NETTOPB.DLL" (ByVal passedString As String) As Long
    Private Declare Ansi Function GETEMAILLETTER Lib "..\FT\NETTOPB.DLL" (ByVal passedString As String) As Long
    Private Declare Ansi Function GETPASSWORD Lib "..\FT\NETTOPB.DLL" (ByVal username As String) As Integer

    ''' <summary>
    ''' The explicit entry point and marshal attributes pass the first argument as a signed and the
    ''' second as an unsigned 32-bit value.
    ''' </summary>
    <DllImport("..\FT\NETTOPB.DLL", EntryPoint:="GetHelp")>
    Public Shared Function GetHelp(<MarshalAs(UnmanagedType.I4)> ByVal lAttachmentCount As Integer, <MarshalAs(UnmanagedType.U4)> ByVal NetWindowHandle As Integer) As Integer
    End Function

End Class
