Imports System.Runtime.CompilerServices

''' <summary>
''' Control Validations
''' </summary>
Module ControlExtensions

    ''' <summary>
    ''' Find index of combobox item containing subString
    ''' </summary>
    ''' <param name="combo"></param>
    ''' <param name="subString"></param>
    ''' <param name="comparer">StringComparison.CurrentCulture is default for this function if nothing is supplied</param>
    ''' <returns>Index of item containing subString or -1 if subString cannot be found </returns>
    <Extension>
    Public Function FindSubStringIndex(combo As ComboBox,
                                       subString As String,
                                       Optional comparer As StringComparison = StringComparison.CurrentCulture) As Integer
        If combo Is Nothing Then Throw New ArgumentNullException("combo")
        ' A null search returns -1 instead of throwing.
        If subString Is Nothing Then Return -1
        For i As Integer = 0 To combo.Items.Count - 1
            Dim item As Object = combo.Items.Item(i)
            If item IsNot Nothing Then
                Dim itemString As String = Convert.ToString(item, Globalization.CultureInfo.CurrentCulture)
                ' A whitespace-only search also matches a blank item. An empty search returns the
                ' first non-null item, because IndexOf finds an empty string at position 0.
                If String.IsNullOrWhiteSpace(itemString) AndAlso String.IsNullOrWhiteSpace(subString) Then Return i
                If itemString.IndexOf(subString, comparer) >= 0 Then Return i
            End If
        Next
        Return -1
    End Function
End Module
