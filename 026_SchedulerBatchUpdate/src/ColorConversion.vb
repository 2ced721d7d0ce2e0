Imports System.Drawing
Imports System.IO
Imports FileHelpers

''' <summary>
''' Maps a colour onto the colour table of SchColors.cfg.
''' </summary>
Public Class ColorConversion

    ''' <summary>
    ''' Returns the table colour nearest to confirmedColor (by red, green and blue), so a confirmed
    ''' colour from the admin settings becomes one the scheduler can show. The colour is returned
    ''' as it is when the table file is missing or empty, or the colour is empty.
    ''' </summary>
    Public Function ConvertConfColor(ByVal confirmedColor As Color, ByVal colorsFile As String) As Color
        If confirmedColor.IsEmpty OrElse Not File.Exists(colorsFile) Then Return confirmedColor

        Dim engine As New FileHelperEngine(Of SchedulerColors)()
        Dim table As SchedulerColors() = engine.ReadFile(colorsFile)
        If table.Length = 0 Then Return confirmedColor

        Return table.Select(Function(c) c.imageRgb).
            OrderBy(Function(c) Square(CInt(c.R) - confirmedColor.R) + Square(CInt(c.G) - confirmedColor.G) + Square(CInt(c.B) - confirmedColor.B)).
            First()
    End Function

    Private Shared Function Square(ByVal value As Integer) As Integer
        Return value * value
    End Function

End Class
