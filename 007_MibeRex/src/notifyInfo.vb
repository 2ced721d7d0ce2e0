' Plain data holder for a size, font, text and short text-location value.
Imports System.Windows.Forms.Calendar
Public Class notifyInfo
    Public Property ttSize As Drawing.Size
    Public Property ttFont As Drawing.Font
    Public Property ttTextLoc As Short
    Public Property ttText As String
End Class
