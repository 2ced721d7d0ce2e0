Imports System
Imports System.Text
Imports Xunit

Public Class PasswordEncodingTests

    ' Form1_Load sends PWD as base64 of Encode(password).Trim(): each byte XOR-ed with its 1-based position.
    ' The expected value is worked out by hand: "Secret12" -> "Rg`v`r6:" -> "UmdgdmByNjo=".
    <Fact>
    Public Sub Encode_XorsEachByteWithItsPosition_AsTheValidationPageExpects()
        Using form As New TelraVel.Form1()
            Dim sent = Convert.ToBase64String(Encoding.UTF8.GetBytes(form.Encode("Secret12").Trim()))
            Assert.Equal("UmdgdmByNjo=", sent)
        End Using
    End Sub
End Class
