Imports System.Runtime.InteropServices

Namespace SendFileTo

    ''' <summary>
    ''' Hands a message to the user's mail program through Simple MAPI (MAPISendMail), which shows
    ''' it for sending: the way e-mail goes when the scheduler is not set to send by SMTP.
    ''' </summary>
    Public Class MAPI
        ''' <summary>
        ''' MAPI_LOGON_UI lets Simple MAPI show a logon prompt when no mail session is open.
        ''' MAPI_DIALOG opens the message in the mail program's compose window instead of sending it
        ''' silently.
        ''' </summary>
        Private Const MAPI_LOGON_UI As Integer = &H1
        Private Const MAPI_DIALOG As Integer = &H8
        Private Const MAPI_TO As Integer = 1

        ''' <summary>
        ''' The window handle passed as hwnd to MAPISendMail, so the MAPI dialogs open as children
        ''' of that window.
        ''' </summary>
        Private ReadOnly owner As IntPtr
        ''' <summary>
        ''' Nothing ever clears this list, so each SendMailPopup call addresses everyone added to
        ''' this instance so far.
        ''' </summary>
        Private ReadOnly recipients As New List(Of String)

        ''' <summary>
        ''' Sequential ANSI layout in Simple MAPI field order. Because it is a class passed ByVal,
        ''' it marshals as a pointer to the structure, so the field order must not change.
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
        Private Class MapiRecipDesc
            Public reserved As Integer
            Public recipClass As Integer
            Public name As String
            Public address As String
            Public eIDSize As Integer
            Public entryID As IntPtr
        End Class

        <DllImport("MAPI32.DLL", CharSet:=CharSet.Ansi)>
        Private Shared Function MAPISendMail(ByVal sess As IntPtr, ByVal hwnd As IntPtr, ByVal message As MapiMessage, ByVal flg As Integer, ByVal rsv As Integer) As Integer
        End Function

        Public Sub New(ByVal ownerHandle As IntPtr)
            owner = ownerHandle
        End Sub

        ''' <summary>
        ''' Adds the address as given, with no check for duplicates or format, and always reports
        ''' success.
        ''' </summary>
        Public Function AddRecipientTo(ByVal email As String) As Boolean
            recipients.Add(email)
            Return True
        End Function

        ''' <summary>Opens the message in the mail program; returns the MAPI result (0 = done).</summary>
        Public Function SendMailPopup(ByVal subject As String, ByVal body As String) As Integer
            ' Recipient records are packed back to back in one block, so record i starts at block
            ' + i * size. For example, the third recipient sits at block + 2 * size.
            Dim size As Integer = Marshal.SizeOf(GetType(MapiRecipDesc))
            Dim block As IntPtr = IntPtr.Zero
            ' With no recipients nothing is allocated, and the message goes out with recips =
            ' IntPtr.Zero and recipCount = 0.
            If recipients.Count > 0 Then block = Marshal.AllocHGlobal(size * recipients.Count)
            Try
                For i As Integer = 0 To recipients.Count - 1
                    ' The address goes in name and address is left Nothing, which leaves the mail
                    ' program to resolve the name.
                    Dim r As New MapiRecipDesc With {.recipClass = MAPI_TO, .name = recipients(i)}
                    ' The last argument is False because the block is fresh memory, so there are
                    ' no old strings to free.
                    Marshal.StructureToPtr(r, New IntPtr(block.ToInt64 + i * size), False)
                Next
                Dim msg As New MapiMessage With {.subject = subject, .noteText = body, .recipCount = recipients.Count, .recips = block}
                ' A zero session with MAPI_LOGON_UI makes MAPI log on itself, showing a prompt if
                ' needed.
                Dim result As Integer = MAPISendMail(IntPtr.Zero, owner, msg, MAPI_LOGON_UI Or MAPI_DIALOG, 0)
                ' 0 means success and 1 is MAPI_USER_ABORT, meaning the user closed the dialog, so
                ' only higher codes are reported.
                If result > 1 Then MsgBox("The mail program could not send the message (MAPI error " & result & ").", MsgBoxStyle.Exclamation, "MibeRex")
                Return result
            Finally
                ' DestroyStructure frees the ANSI strings that StructureToPtr allocated for each
                ' record. FreeHGlobal then releases the block itself, and this runs even when the
                ' call throws.
                If block <> IntPtr.Zero Then
                    For i As Integer = 0 To recipients.Count - 1
                        Marshal.DestroyStructure(New IntPtr(block.ToInt64 + i * size), GetType(MapiRecipDesc))
                    Next
                    Marshal.FreeHGlobal(block)
                End If
            End Try
        End Function
    End Class

End Namespace
