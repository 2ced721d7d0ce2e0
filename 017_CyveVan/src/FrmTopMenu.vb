' Designer-side part of a dockable form class. Dispose releases the designer's component container
' and then the base form. The menu items are WithEvents fields, so their events can be handled
' elsewhere in the class. The class also holds three numeric constants and private tree and list
' view fields.
Option Strict On
Option Explicit On
Option Infer Off

Imports CyveVan.DDMListView
Imports CommonConfigLib.CommonConfigClass

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmTopMenu
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the container throws.
        Try
            ' Managed components are released only on explicit disposal, and only when the
            ' container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new item moves any Handles-bound event
    ''' handlers onto that item.
    ''' </summary>
    Friend WithEvents TestSfpFormToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents GetClientListToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SFPSetupOptionsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents GetWebview2ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents GetWebview2SSOToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RefreshSSOCredentialsToolStripMenuItem As ToolStripMenuItem

    Private Const DAT_DESCRIPTION As Long = 1
    Private Const DAT_STATUS As Long = 2
    Private Const DAT_VERIFY As Long = 3

    ''' <summary>
    ''' These fields start as Nothing until assigned, and without WithEvents no Handles clause can
    ''' bind to their events.
    ''' </summary>
    Private _DdmTree1 As DDMTree
    Private _DdmListView1 As DDMListView

End Class
