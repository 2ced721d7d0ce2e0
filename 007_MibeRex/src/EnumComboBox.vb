Imports System.ComponentModel


''' <summary>
''' Binds a ComboBox to an enum: each item shows the member's Description (or its name) and
''' carries the member's Integer value. Call setEnumValues before reading or setting the
''' selection.
''' </summary>
Public Class EnumComboBox

    'A class to enhance a combo to allow it to bind to an enumeration

    Public Sub New(ByVal cxbx As ComboBox, ByVal typ As Type)
        myComboBox = cxbx
        myEnum = typ
    End Sub


    Private m_EnumValue As Type

    Public Property EnumValue() As Type
        Get
            Return m_EnumValue
        End Get
        Set(ByVal value As Type)
            m_EnumValue = value
        End Set
    End Property


    ''' <summary>
    ''' With nothing selected, SelectedValue is Nothing and CInt gives 0, so the member whose
    ''' value is 0, if any, is returned.
    ''' </summary>
    Public Overloads Function GetComboSelected() As String

        'a combox is bound to an enum as a class. the value will be that of the SPECIFIC enum
        Dim iInt As Integer = CInt(myComboBox.SelectedValue)
        Dim sSelected As String = System.Enum.GetName(myEnum, iInt)


        Return sSelected

    End Function

    Public Sub SetComboSelected(ByVal sSelected As String)

        'given a text name of our enum -- which appears in the combo, just set that item selected.


        ' The matching name is selected by its own enum value, e.g. "B" in A=0, B=5 sets 5.
        ' An unknown name leaves the selection as it was.
        Dim sEnumName As String
        For Each sEnumName In System.Enum.GetNames(myEnum)


            If sEnumName = sSelected Then
                myComboBox.SelectedValue = CInt(System.Enum.Parse(myEnum, sEnumName))
                Exit For
            End If

        Next

    End Sub

    Public Sub setEnumValues()

        'the purpose of this function is to turn a label-rich enum into a list


        ' ensure that we are working with an enum
        If Not myEnum.IsEnum() Then
            Throw New ArgumentException("Only Enum types can be set")
        Else

            'a list of text (labels) and values
            Dim eNames As New List(Of KeyValuePair(Of String, Integer))()

            ' loop through enum values
            Dim enumValue As Integer
            ' Values come in ascending numeric order, which sets the list order.
            For Each enumValue In [Enum].GetValues(myEnum)

                'the value as a constant
                Dim strName As String = System.Enum.GetName(myEnum, enumValue)

                'the text that will go in our node list
                Dim strDescription As String = strName

                Dim fi As System.Reflection.FieldInfo = myEnum.GetField(strName)
                Dim attrs As DescriptionAttribute() = DirectCast(fi.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())

                ' A missing or empty Description falls back to the member name.
                If attrs.Length > 0 Then
                    Dim strEnumDesc As String = attrs(0).Description
                    If Not String.IsNullOrEmpty(strEnumDesc) Then
                        strDescription = strEnumDesc
                    End If
                End If


                ' bind the nice-text and integer value together, and add to our box list
                eNames.Add(New KeyValuePair(Of String, Integer)(strDescription, enumValue))

            Next

            ' "Key" and "Value" are KeyValuePair property names, and they are set before
            ' DataSource so the first binding already uses them.
            myComboBox.DisplayMember = "Key"
            myComboBox.ValueMember = "Value"

            myComboBox.DataSource = eNames

        End If

    End Sub

    Public Property myComboBox() As ComboBox
    Public Property myEnum() As Type

End Class
