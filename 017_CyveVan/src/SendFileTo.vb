Imports System.Runtime.InteropServices

Namespace SendFileTo

    ''' <summary>
    ''' Hands the chosen documents to the user's mail program through Simple MAPI (MAPISendMail),
    ''' which opens a new message with them attached: the way documents are e-mailed when the
    ''' manager is not set to send by SMTP.
    ''' </summary>
    Public Class MAPI
        ''' <summary>
        ''' Lets Simple MAPI show a logon dialog when the mail program needs one.
        ''' </summary>
        Private Const MAPI_LOGON_UI As Integer = &H1
        ''' <summary>
        ''' Shows the message to the user to complete and send, rather than sending it directly.
        ''' </summary>
        Private Const MAPI_DIALOG As Integer = &H8

        ''' <summary>
        ''' Filled by AddAttachment and never cleared, so each SendMailPopup attaches every path
        ''' added so far.
        ''' </summary>
        Private ReadOnly attachments As New List(Of String)

        ''' <summary>
        ''' A class passed ByVal is marshalled as a pointer to its fields, as MAPISendMail expects;
        ''' the field order must match the native MapiMessage layout.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
        Private Class MapiMessage
            Public reserved As Integer
            Public subject As String
            Public noteText As String
            Public messageType As String
            Public dateReceived As String
            Public conversationID As String
            Public flags As Integer
            Public originator As IntPtr
            Public recipCount As Integer
            Public recips As IntPtr
            Public fileCount As Integer
            Public files As IntPtr
        End Class

        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
        Private Class MapiFileDesc
            Public reserved As Integer
            Public flags As Integer
            Public position As Integer
            Public pathName As String
            Public fileName As String
            Public fileType As IntPtr
        End Class

        <DllImport("MAPI32.DLL", CharSet:=CharSet.Ansi)>
        Private Shared Function MAPISendMail(ByVal sess As IntPtr, ByVal hwnd As IntPtr, ByVal message As MapiMessage, ByVal flg As Integer, ByVal rsv As Integer) As Integer
        End Function

        Public Sub AddAttachment(ByVal path As String)
            attachments.Add(path)
        End Sub

        ''' <summary>Opens the message in the mail program; returns the MAPI result (0 = done).</summary>
        Public Function SendMailPopup(ByVal subject As String, ByVal body As String) As Integer
            ' Size of one unmanaged record; record i starts i times this many bytes into the
            ' block, e.g. the third at 2 * size.
            Dim size As Integer = Marshal.SizeOf(GetType(MapiFileDesc))
            Dim block As IntPtr = IntPtr.Zero
            ' With no attachments no block is allocated, and files stays IntPtr.Zero with
            ' fileCount 0.
            If attachments.Count > 0 Then block = Marshal.AllocHGlobal(size * attachments.Count)
            Try
                For i As Integer = 0 To attachments.Count - 1
                    ' A position of -1 attaches the file without placing it in the body text.
                    Dim d As New MapiFileDesc With {.position = -1, .pathName = attachments(i), .fileName = IO.Path.GetFileName(attachments(i))}
                    ' The block is freshly allocated, so there are no old strings to free (False).
                    Marshal.StructureToPtr(d, New IntPtr(block.ToInt64 + i * size), False)
                Next
                ' Recipients are left at zero, so the user enters them in the mail program's
                ' dialog.
                Dim msg As New MapiMessage With {.subject = subject, .noteText = body, .fileCount = attachments.Count, .files = block}
                Dim result As Integer = MAPISendMail(IntPtr.Zero, IntPtr.Zero, msg, MAPI_LOGON_UI Or MAPI_DIALOG, 0)
                ' 0 is success and 1 is the user cancelling, so only real errors produce a
                ' message.
                If result > 1 Then MsgBox("The mail program could not open the message (MAPI error " & result & ").", MsgBoxStyle.Exclamation, "Contoso Documents")
                Return result
            Finally
                ' DestroyStructure frees the ANSI strings that StructureToPtr allocated for each
                ' record before the block itself is freed; this runs even when MAPISendMail
                ' throws.
                If block <> IntPtr.Zero Then
                    For i As Integer = 0 To attachments.Count - 1
                        Marshal.DestroyStructure(New IntPtr(block.ToInt64 + i * size), GetType(MapiFileDesc))
                    Next
                    Marshal.FreeHGlobal(block)
                End If
            End Try
        End Function
    End Class

End Namespace
