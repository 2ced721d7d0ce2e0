Imports System.IO
Imports ObroLin

''' <summary>
''' The tax program's clients, read from its name index of returns (My.Settings.NameIndexFile)
''' through ObroLin's reader; typing narrows the list by name or ID. OK hands the chosen client's
''' ID (nine digits), name, e-mail and return type (I for a 1040) to the caller.
''' </summary>
Public Class FrmClientList
    Private mainWindow As Form1
    Private clients As New List(Of ReadNameNDX)
    Private listed As New List(Of ReadNameNDX)

    Public Property SelectedSSN As String
    Public Property SelectedName As String
    Public Property selectedEmail As String
    Public Property selectedRetType As String

    Public Sub New(ByVal pHnd As IntPtr)
        InitializeComponent()
        mainWindow = CType(Control.FromHandle(pHnd), Form1)
    End Sub

    ''' <summary>The name index file: the setting, relative to the program's folder unless rooted.</summary>
    Public Shared Function NameIndexPath() As String
        Dim f As String = My.Settings.NameIndexFile.Replace("\"c, Path.DirectorySeparatorChar)
        If Not Path.IsPathRooted(f) Then f = Path.Combine(Path.GetDirectoryName(GetType(FrmClientList).Assembly.Location), f)
        Return Path.GetFullPath(f)
    End Function

    Private Sub FrmClientList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim file As String = NameIndexPath()
        If IO.File.Exists(file) Then
            clients = New ReadNameNDX().ReadNameNDXFile(file, ApplicationState.TaxYearSet).OrderBy(Function(c) c.TaxPayerName).ToList
        Else
            MsgBox("The tax program's client list (" & file & ") was not found.", MsgBoxStyle.Exclamation, "MibeRex")
        End If
        FillList()
    End Sub

    Private Sub FindTXT_TextChanged(sender As Object, e As EventArgs) Handles FindTXT.TextChanged
        FillList()
    End Sub

    Private Sub FillList()
        Dim t As String = FindTXT.Text.Trim.ToLower
        listed = clients.Where(Function(c) t = "" OrElse c.TaxPayerName.ToLower.Contains(t) OrElse c.IDNumber.Contains(t)).ToList
        ClientsLV.Items.Clear()
        For Each c In listed
            ClientsLV.Items.Add(New ListViewItem({c.TaxPayerName, ReturnTypeOf(c), c.IDNumber.PadLeft(9, "0"c), c.Email}))
        Next
        If ClientsLV.Items.Count > 0 Then ClientsLV.Items(0).Selected = True
    End Sub

    ''' <summary>The index leaves the return type blank for a 1040 (an individual).</summary>
    Private Shared Function ReturnTypeOf(ByVal c As ReadNameNDX) As String
        Return If(String.IsNullOrWhiteSpace(c.ReturnType), "I", c.ReturnType.Trim.ToUpper)
    End Function

    Private Sub OkBTN_Click(sender As Object, e As EventArgs) Handles OkBTN.Click, ClientsLV.DoubleClick
        If ClientsLV.SelectedIndices.Count = 0 Then Exit Sub
        Dim c As ReadNameNDX = listed(ClientsLV.SelectedIndices(0))
        SelectedSSN = c.IDNumber.PadLeft(9, "0"c)
        SelectedName = c.TaxPayerName
        selectedEmail = c.Email
        selectedRetType = ReturnTypeOf(c)
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub CancelBTN_Click(sender As Object, e As EventArgs) Handles CancelBTN.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
End Class
