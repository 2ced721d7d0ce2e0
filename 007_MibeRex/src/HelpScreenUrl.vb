''' <summary>
''' Supplies fixed help web addresses through shared functions, each returning a constant string;
''' KnowledgeBase's ends with an empty Keywords query value.
''' </summary>
Public Class HelpScreenUrl
  
    Public Shared Function SoftwareManual() As String

        Return "https://support.vendor.example/site/nonauth/education/resources.aspx?Y=2019"

    End Function

    Public Shared Function KnowledgeBase() As String

        Return "https://kb.vendor.example/Site/Search/?Keywords="

    End Function

    Public Shared Function SoftwareSupport()

        Return "https://support.vendor.example/"

    End Function


End Class
