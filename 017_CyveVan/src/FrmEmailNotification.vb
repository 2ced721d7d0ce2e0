' Lets the user switch upload email notification on or off, and keeps that choice in an INI file
' through IniFile as SFPUploadEmailOn. The Boolean constructor loads the stored value into the two
' radio buttons. Save writes the value back and then calls Notify, which shows a short owner-drawn
' tooltip near the bottom of the form. Notify keeps the font, measured text size and padding in
' the tooltip's Tag, and the Popup and Draw handlers read that Tag to size and paint the tooltip.
' Text comparison makes string comparisons in this file case-insensitive.
Option Compare Text

Imports ObroLin

Public Class FrmEmailNotification
    Private _NotifySection As System.Windows.Forms.ToolTip
    Public Property NotifySection() As System.Windows.Forms.ToolTip
        Get
            Return _NotifySection
        End Get
        Set(ByVal value As System.Windows.Forms.ToolTip)
            _NotifySection = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Unlike the parameterless constructor, this one loads the saved setting into the radio
    ''' buttons.
    ''' </summary>
    Public Sub New(ByVal boolSetNotify As Boolean)
        InitializeComponent()
        ReadLocalSettings()
    End Sub
    Private Sub radioButtonUploadEmailNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioButtonUploadEmailNo.CheckedChanged

    End Sub

    Private Sub radioButtonUploadEmailYes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioButtonUploadEmailYes.CheckedChanged

    End Sub

    Private Sub label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles label1.Click

    End Sub
    Private Sub SaveLocalSettings()

        Dim sPath As String = AppDomain.CurrentDomain.BaseDirectory

        ' Upper-cases the base directory and swaps DDM for CF, so a base of C:\Apps\ddm\ gives
        ' C:\APPS\CF\DMSSetup.ini. ReadLocalSettings builds the same path, so both methods use one
        ' file.
        Dim IniFilePath As String = String.Format("{0}{1}", sPath.ToUpper.Replace("DDM", "CF").TrimEnd, "DMSSetup.ini")

        Dim intOn As Integer
        ' Stores 1 when Yes is checked and 0 otherwise, which is the form ReadLocalSettings tests
        ' against "1".
        intOn = Convert.ToInt32(radioButtonUploadEmailYes.Checked)
        IniFile.Write("SFPUploadEmailOn", intOn.ToString, IniFilePath, "CyveVan")
        Notify("Settings saved", 1200)

    End Sub

    Public Sub Notify(ByVal msg As String, duration As Integer)

        Dim info As New NotifyInfo
        info.ttText = msg
        info.ttFont = New Font("Helvetica", 22)
        info.ttTextLoc = 50
        info.ttSize = TextRenderer.MeasureText(info.ttText, info.ttFont)

        ' Disposes the previous tooltip and its font first, so repeated saves do not keep old
        ' tooltips or fonts alive.
        If NotifySection IsNot Nothing Then
            If TypeOf NotifySection.Tag Is NotifyInfo Then
                Dim oldInfo As NotifyInfo = CType(NotifySection.Tag, NotifyInfo)
                If oldInfo.ttFont IsNot Nothing Then oldInfo.ttFont.Dispose()
            End If
            NotifySection.Dispose()
        End If
        NotifySection = New System.Windows.Forms.ToolTip()
        NotifySection.OwnerDraw = True

        NotifySection.BackColor = SystemColors.ControlDarkDark
        NotifySection.OwnerDraw = True
        AddHandler NotifySection.Draw, AddressOf NotifySection_Draw
        AddHandler NotifySection.Popup, AddressOf NotifySection_Popup
        NotifySection.Tag = info

        Dim config As NotifyInfo = NotifySection.Tag
        ' Centres the tooltip horizontally with the padding included. A 600-pixel-wide form and
        ' 200-pixel text give (600 - (200 + 100)) / 2 = 150, and the tooltip is placed at
        ' Me.Height - 100 vertically.
        NotifySection.Show(info.ttText, Me, CType(((Me.Width - (info.ttSize.Width + (config.ttTextLoc * 2))) / 2), Integer), Me.Height - 100, duration)

    End Sub

    ''' <summary>
    ''' Sizes the tooltip to the measured text, plus ttTextLoc padding on each side and 10 extra
    ''' pixels of height, matching the width Notify centred.
    ''' </summary>
    Private Sub NotifySection_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs)
        Dim info As NotifyInfo = NotifySection.Tag
        e.ToolTipSize = New Size(info.ttSize.Width + (info.ttTextLoc * 2), info.ttSize.Height + 10)
    End Sub

    ''' <summary>
    ''' Paints a mostly opaque dark background, then draws the text ttTextLoc pixels from the left
    ''' and 5 pixels down, inside the size Popup set.
    ''' </summary>
    Private Sub NotifySection_Draw(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawToolTipEventArgs)
        Dim info As NotifyInfo = NotifySection.Tag
        Using backBrush As New SolidBrush(Color.FromArgb(240, SystemColors.ControlDarkDark))
            e.Graphics.FillRectangle(backBrush, e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
        End Using
        Using textBrush As New SolidBrush(SystemColors.ControlLightLight)
            e.Graphics.DrawString(e.ToolTipText, info.ttFont, textBrush, New PointF(CType(info.ttTextLoc, Single), CType(5, Single)))
        End Using

    End Sub
    Private Sub ButtonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSave.Click
        SaveLocalSettings()
    End Sub
    Private Sub ReadLocalSettings()
        Dim sPath As String = AppDomain.CurrentDomain.BaseDirectory
        Dim IniFilePath As String = String.Format("{0}{1}", sPath.ToUpper.Replace("DDM", "CF").TrimEnd, "DMSSetup.ini")

        Dim strUploadWebHook As String = IniFile.Read("SFPUploadEmailOn", IniFilePath, "CyveVan")

        ' An empty value and any value other than "1" both select No, so Yes is chosen only for a
        ' stored 1.
        If Not String.IsNullOrEmpty(strUploadWebHook.ToString) Then
            If strUploadWebHook = "1" Then
                radioButtonUploadEmailYes.Checked = True
                radioButtonUploadEmailNo.Checked = False
            Else
                radioButtonUploadEmailYes.Checked = False
                radioButtonUploadEmailNo.Checked = True
            End If
        Else
            radioButtonUploadEmailYes.Checked = False
            radioButtonUploadEmailNo.Checked = True
        End If

    End Sub
End Class
